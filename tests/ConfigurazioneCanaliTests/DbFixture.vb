Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in on a free port of 127.0.0.1 with an empty data folder and loads
''' the CEAMTF_CONFIG schema of 040_ConfigurazioneDB.
''' </summary>
Public Class DbFixture
    Implements IDisposable

    Private mServer As Process
    Private mDati As String
    Public ReadOnly ConnStr As String

    Public Sub New()
        Dim bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        mDati = Path.Combine(Path.GetTempPath(), "cc_test_" & Guid.NewGuid.ToString("N"))
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(bin, "SqlServer", "SqlServer.exe") & """ --data """ & mDati & """ --port 0 --browser-port 0")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mServer = Process.Start(psi)
        Dim riga As String = mServer.StandardOutput.ReadLine()
        Dim porta As String = Text.RegularExpressions.Regex.Match(riga, "127\.0\.0\.1:(\d+)").Groups(1).Value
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

    Public Sub Esegui(ByVal sql As String)
        Using c As New SqlConnection(ConnStr)
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mServer.HasExited Then mServer.Kill()
        mServer.Dispose()
        Try
            Directory.Delete(mDati, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
