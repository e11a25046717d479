Imports System.Data.SqlClient

''' <summary>
''' Sizes of the databases on the server of ConnectionString.
''' </summary>
Public Class cConfigDB
    Private mConnStr As String = ""
    Private mExMessage As String = ""

    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal value As String)
            mConnStr = value
        End Set
    End Property

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    ''' <summary>
    ''' Size of database Nome in KB: 0 when the server has no such database, -1 with ExMessage set
    ''' on an error.
    ''' </summary>
    Public Function DimensioneDatabase(ByVal Nome As String) As Long
        Try
            Dim inst As New cInstallDB
            inst.ConnectionString = mConnStr
            If Not inst.EsisteDatabase(Nome) Then Return 0
            Using cnn As New SqlConnection(inst.ConnStrDb(Nome))
                cnn.Open()
                ' size counts pages of 8 KB
                Using Comm As New SqlCommand("SELECT SUM(size) FROM sys.database_files", cnn)
                    Dim v As Object = Comm.ExecuteScalar
                    If v Is Nothing OrElse IsDBNull(v) Then Return 0
                    Return CLng(v) * 8
                End Using
            End Using
        Catch ex As Exception
            mExMessage = ex.Message
            Return -1
        End Try
    End Function
End Class
