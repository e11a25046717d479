Imports System.IO

''' <summary>Starts the SQL Server stand-in (stubs/SqlServer) on a free port with an empty data folder.</summary>
Public Class StandIn
    Implements IDisposable

    Private mProc As Process
    Public ReadOnly Dati As String = Path.Combine(Path.GetTempPath(), "cdbtest_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Porta As Integer

    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(dir, "bin", "SqlServer", "SqlServer.exe") & """ --data """ & Dati & """ --port 0 --browser-port 0")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mProc = Process.Start(psi)
        Dim riga As String = mProc.StandardOutput.ReadLine()
        Porta = CInt(riga.Split(":"c)(1).Split(","c)(0).Trim)
    End Sub

    ''' <summary>A data connection string as the program writes it, pointed at the stand-in.</summary>
    Public Function ConnStr(Optional ByVal Db As String = "CEAMTF") As String
        Return "Data Source=127.0.0.1," & Porta & ";Initial Catalog=" & Db & ";User ID=RalravikTele;Password=x"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mProc.HasExited Then mProc.Kill()
        mProc.WaitForExit()
        Try
            Directory.Delete(Dati, True)
        Catch
        End Try
    End Sub
End Class
