' The SQL Server stand-in with the CEAMTF_CONFIG schema of 040_ConfigurazioneDB loaded.
Public Class DbFixture
    Inherits StandIn

    Public Sub New()
        CaricaSchema()
    End Sub
End Class
