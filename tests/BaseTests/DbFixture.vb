Imports System.Data.SqlClient
Imports System.IO

' Starts the SQL Server stand-in (stubs/SqlServer) on a free port of 127.0.0.1 with an empty data
' folder and loads the CEAMTF_CONFIG schema of 040_ConfigurazioneDB.
Public Class DbFixture
    Implements IDisposable

    Private mServer As Process
    Private mDati As String = Path.Combine(Path.GetTempPath(), "base_test_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly ConnStr As String

    Public Sub New()
        Dim bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(bin, "SqlServer", "SqlServer.exe") & """ --data """ & mDati & """ --port 0 --browser-port 0")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mServer = Process.Start(psi)
        Dim porta As String = Text.RegularExpressions.Regex.Match(mServer.StandardOutput.ReadLine(), "127\.0\.0\.1:(\d+)").Groups(1).Value
        ConnStr = "Data Source=127.0.0.1," & porta & ";Initial Catalog=CEAMTF_CONFIG;User ID=test;Password=test"
        Dim schema As String = File.ReadAllText(Path.Combine(bin, "..", "040_ConfigurazioneDB", "src", "Schema", "CEAMTF_CONFIG.sql"))
        Using c As New SqlConnection(ConnStr)
            c.Open()
            For Each lotto As String In Text.RegularExpressions.Regex.Split(schema, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                If lotto.Trim <> "" Then
                    Using cmd As New SqlCommand(lotto, c)
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Next
        End Using
    End Sub

    Public Function Valore(ByVal sql As String) As Object
        Using c As New SqlConnection(ConnStr)
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mServer.HasExited Then mServer.Kill()
        mServer.Dispose()
        Try
            Directory.Delete(mDati, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
