Imports System.Data.SqlClient

''' <summary>
''' Named properties of the program, kept as text in table Proprieta (PR_Nome, PR_Valore) of the
''' configuration database.
''' </summary>
Public Class cGen
    Private mConnStr As String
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
    ''' Returns 0 and sets Valore when the property is stored, 1 leaving Valore unchanged when it is
    ''' not, and -1 with ExMessage set on an error.
    ''' </summary>
    Public Function LeggiProprieta(ByVal Nome As String, ByRef Valore As String) As Integer
        Try
            Using cnn As New SqlConnection(mConnStr)
                cnn.Open()
                Using cmd As New SqlCommand("SELECT PR_Valore FROM Proprieta WHERE PR_Nome = @Nome", cnn)
                    cmd.Parameters.AddWithValue("@Nome", Nome)
                    Dim v As Object = cmd.ExecuteScalar()
                    If v Is Nothing Then Return 1
                    Valore = If(IsDBNull(v), "", CStr(v))
                    Return 0
                End Using
            End Using
        Catch ex As Exception
            mExMessage = ex.Message
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Stores Valore under Nome, replacing the value there. Returns False with ExMessage set on an
    ''' error.
    ''' </summary>
    Public Function ScriviProprieta(ByVal Nome As String, ByVal Valore As String) As Boolean
        Try
            Using cnn As New SqlConnection(mConnStr)
                cnn.Open()
                Using cmd As New SqlCommand("UPDATE Proprieta SET PR_Valore = @Valore WHERE PR_Nome = @Nome", cnn)
                    cmd.Parameters.AddWithValue("@Nome", Nome)
                    cmd.Parameters.AddWithValue("@Valore", If(Valore, ""))
                    If cmd.ExecuteNonQuery() = 0 Then
                        cmd.CommandText = "INSERT INTO Proprieta (PR_Nome, PR_Valore) VALUES (@Nome, @Valore)"
                        cmd.ExecuteNonQuery()
                    End If
                End Using
            End Using
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function
End Class
