Imports System.IO
Imports System.Threading
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars

' One serial stand-in (stubs/SerialDevices) and a CALRAVEL Nodes whose channels use it, the way the
' main program adds them: Nodes.Add(VarAddress) with the driver library's file in the NetConfig.
Public Class SerialDevice
    Implements IDisposable

    Public ReadOnly Port As String = "ttyUSBt" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Public ReadOnly Record As String = Path.Combine(Path.GetTempPath(), "serial-" & Guid.NewGuid().ToString("N") & ".jsonl")
    Public ReadOnly Nodes As New CALRAVEL.Nodes.Nodes
    Public Simulating As Boolean
    Private ReadOnly _stub As Process

    Public Sub New(ByVal ParamArray args() As String)
        Dim all = {Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "serial_devices.py"), args(0), Port}.Concat(args.Skip(1).Select(Function(a) If(a = "RECORD", Record, a)))
        ' Every argument is quoted, so a path stays a single argument.
        Dim psi As New ProcessStartInfo("/usr/bin/python3", String.Join(" ", all.Select(Function(a) """" & a & """")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.EnvironmentVariables.Remove("LD_PRELOAD")
        _stub = Process.Start(psi)
        _stub.StandardOutput.ReadLine()
    End Sub

    Public Function AddVar(ByVal library As Type, ByVal model As String, ByVal device As String, ByVal id As String) As Var
        Dim cfg As New NetConfig
        ' The path ends with a separator because the file name is kept separately.
        cfg.Assembly.FilePath = Path.GetDirectoryName(library.Assembly.Location) & Path.DirectorySeparatorChar
        cfg.Assembly.FileName = Path.GetFileName(library.Assembly.Location)
        cfg.Port.Type = PORT_TYPE.PT_232
        cfg.Port.Address = Port
        ' Simulating is read here, at the moment the var is added.
        cfg.Simulating = Simulating
        Dim a As New VarAddress
        a.NetConfig = cfg
        a.DeviceModel = model
        a.DeviceAddress = device
        a.ID = id
        Return Nodes.Add(a)
    End Function

    ' Waits until the condition holds or the seconds pass.
    Public Shared Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal secs As Integer = 15) As Boolean
        Dim until As Date = Now.AddSeconds(secs)
        ' The condition is tested before the deadline, so one that holds returns True even once
        ' time has run out; otherwise it is polled every 50 ms.
        Do Until cond()
            If Now > until Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    Public Function Recorded() As String()
        Return If(File.Exists(Record), File.ReadAllLines(Record), New String() {})
    End Function

    ' Ends the stand-in, as if the adapter were pulled out: its pseudo-terminal goes away.
    Public Sub Unplug()
        _stub.Kill()
        _stub.WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The names are taken before Nodes.Dispose, and each node's Address plus ".xml" is deleted
        ' together with the record and port files.
        Dim files = Nodes.Cast(Of CALRAVEL.Nodes.Node).Select(Function(n) n.Address & ".xml").ToList()
        Nodes.Dispose()
        ' Unplug may already have ended the process.
        If Not _stub.HasExited Then _stub.Kill()
        _stub.WaitForExit()
        For Each f In files.Concat({Record, Port})
            If File.Exists(f) Then File.Delete(f)
        Next
    End Sub
End Class
