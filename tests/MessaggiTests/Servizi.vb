Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

' Starts the stand-ins and servers the tests talk to (Debian's python3), each on a free 127.0.0.1 port.
Public Module Servizi
    Public Function PortaLibera() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        PortaLibera = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ' Script from the test folder (or "-m module") with its arguments; waits for its "ready" line, or for
    ' the given port to answer when the program prints none.
    Public Function Avvia(ByVal script As String, ByVal porta As Integer, ParamArray args() As String) As Process
        If Not script.StartsWith("-") Then script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, script)
        Dim psi As New ProcessStartInfo("/usr/bin/python3", String.Join(" ", {script}.Concat(args).Select(Function(a) """" & a & """")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables.Remove("LD_PRELOAD")
        Dim p As Process = Process.Start(psi)
        If porta = 0 Then
            p.StandardOutput.ReadLine()
        Else
            Dim sw = Stopwatch.StartNew()
            Do
                Try
                    Using c As New TcpClient("127.0.0.1", porta)
                    End Using
                    Exit Do
                Catch ex As SocketException When sw.ElapsedMilliseconds < 10000
                    Threading.Thread.Sleep(50)
                End Try
            Loop
        End If
        Return p
    End Function

    ' The SQL Server stand-in (stubs/SqlServer) on a free port, databases installed by ConfigurazioneDB's cInstallDB; gives
    ' the connection string of the configuration database.
    Public Function AvviaDb(ByRef connStr As String) As StandIn
        Dim db As New StandIn
        Dim inst As New ConfigurazioneDB.cInstallDB With {.ConnectionString = db.ConnStr("CEAMTF")}
        If Not inst.InstallaDatabase() Then Throw New InvalidOperationException(inst.ExMessage)
        connStr = inst.ConnStrDb(ConfigurazioneDB.cInstallDB.DB_CONF)
        Return db
    End Function

    Public Sub Ferma(ByVal p As Process)
        p.Kill()
        p.WaitForExit()
    End Sub
End Module
