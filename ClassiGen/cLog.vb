Imports System.Data.SqlClient

''' <summary>
''' Writes events to table Log (LG_Tempo, LG_Msg) of the configuration database, read back by fLog.
''' </summary>
Public Class cLog
    Private mConnStr As String
    Private mExMessage As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal ConnectionString As String)
        mConnStr = ConnectionString
    End Sub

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
    ''' Stores Msg with the current time. Returns False with ExMessage set on an error.
    ''' </summary>
    Public Function ScriviMessaggio(ByVal Msg As String) As Boolean
        Try
            Using cnn As New SqlConnection(mConnStr)
                cnn.Open()
                Using cmd As New SqlCommand("INSERT INTO Log (LG_Tempo, LG_Msg) VALUES (@Tempo, @Msg)", cnn)
                    cmd.Parameters.Add("@Tempo", SqlDbType.DateTime).Value = Now
                    cmd.Parameters.AddWithValue("@Msg", Msg)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function
End Class
