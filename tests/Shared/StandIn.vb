Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer) on a free port of 127.0.0.1 with an empty data
''' folder; shared by the test projects that need a database.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Private mProc As Process
    Public ReadOnly Dati As String = Path.Combine(Path.GetTempPath(), "standin_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Porta As Integer

    Public Sub New()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "SqlServer", "SqlServer.exe") & """ --data """ & Dati & """ --port 0 --browser-port 0")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        ' The serial-port shim some test hosts preload has no business in the server.
        psi.EnvironmentVariables.Remove("LD_PRELOAD")
        mProc = Process.Start(psi)
        Porta = CInt(Text.RegularExpressions.Regex.Match(mProc.StandardOutput.ReadLine(), "127\.0\.0\.1:(\d+)").Groups(1).Value)
    End Sub

    ''' <summary>A connection string as the program writes it, pointed at the stand-in.</summary>
    Public Function ConnStr(Optional ByVal Db As String = "CEAMTF_CONFIG") As String
        Return "Data Source=127.0.0.1," & Porta & ";Initial Catalog=" & Db & ";User ID=RalravikTele;Password=x"
    End Function

    ''' <summary>Loads ConfigurazioneDB's configuration schema batch by batch, for projects that don't reach cInstallDB.</summary>
    Public Sub CaricaSchema()
        Dim schema As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "ConfigurazioneDB", "Schema", "CEAMTF_CONFIG.sql"))
        For Each lotto As String In Text.RegularExpressions.Regex.Split(schema, "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
            If lotto.Trim <> "" Then Esegui(lotto)
        Next
    End Sub

    Public Sub Esegui(ByVal sql As String)
        Valore(sql)
    End Sub

    Public Function Valore(ByVal sql As String) As Object
        Using c As New SqlConnection(ConnStr())
            c.Open()
            Using cmd As New SqlCommand(sql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mProc.HasExited Then mProc.Kill()
        mProc.WaitForExit()
        Try
            Directory.Delete(Dati, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
