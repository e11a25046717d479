' The SQL Server stand-in with the CEAMTF_CONFIG schema of ConfigurazioneDB loaded.
Public Class DbFixture
    Inherits StandIn

    Public Sub New()
        CaricaSchema()
    End Sub
End Class
