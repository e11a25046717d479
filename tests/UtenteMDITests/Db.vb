Imports System.Data.SqlClient

''' <summary>
''' The SQL Server stand-in with both databases installed by cInstallDB, and the program's
''' connection strings pointed at it.
''' </summary>
Public Class Db
    Inherits StandIn

    Public Sub New()
        UtenteMDI.VariabiliGlobali.ConnStr = ConnStr("CEAMTF")
        UtenteMDI.VariabiliGlobali.ConnStrConf = Conf
        Dim i As New ConfigurazioneDB.cInstallDB With {.ConnectionString = UtenteMDI.VariabiliGlobali.ConnStr}
        If Not i.InstallaDatabase() Then Throw New Exception(i.ExMessage)
    End Sub

    Public ReadOnly Property Conf() As String
        Get
            Return ConnStr("CEAMTF_CONFIG")
        End Get
    End Property

    Public Overloads Function Valore(ByVal Cnn As String, ByVal Sql As String) As Object
        Using c As New SqlConnection(Cnn)
            c.Open()
            Return New SqlCommand(Sql, c).ExecuteScalar()
        End Using
    End Function
End Class
