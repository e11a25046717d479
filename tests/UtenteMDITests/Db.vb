Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer) on a free port with both databases installed by
''' cInstallDB, and the program's connection strings pointed at it.
''' </summary>
Public Class Db
    Implements IDisposable

    Private ReadOnly mProc As Process
    Private ReadOnly mDati As String = Path.Combine(Path.GetTempPath(), "mditest_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(dir, "bin", "SqlServer", "SqlServer.exe") & """ --data """ & mDati & """ --port 0 --browser-port 0")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mProc = Process.Start(psi)
        Dim porta As String = mProc.StandardOutput.ReadLine().Split(":"c)(1).Split(","c)(0).Trim
        UtenteMDI.VariabiliGlobali.ConnStr = "Data Source=127.0.0.1," & porta & ";Initial Catalog=CEAMTF;User ID=u;Password=p"
        UtenteMDI.VariabiliGlobali.ConnStrConf = Conf
        Dim i As New ConfigurazioneDB.cInstallDB With {.ConnectionString = UtenteMDI.VariabiliGlobali.ConnStr}
        If Not i.InstallaDatabase() Then Throw New Exception(i.ExMessage)
    End Sub

    Public ReadOnly Property Conf() As String
        Get
            Return UtenteMDI.VariabiliGlobali.ConnStr.Replace("CEAMTF;", "CEAMTF_CONFIG;")
        End Get
    End Property

    Public Function Valore(ByVal Cnn As String, ByVal Sql As String) As Object
        Using c As New SqlConnection(Cnn)
            c.Open()
            Return New SqlCommand(Sql, c).ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mProc.HasExited Then mProc.Kill()
        mProc.WaitForExit()
        Try
            Directory.Delete(mDati, True)
        Catch
        End Try
    End Sub
End Class
