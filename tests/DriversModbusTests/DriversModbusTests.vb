Imports System.IO
Imports System.Threading
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports Xunit

' The Modbus TCP driver files loaded by CALRAVEL Nodes as the program configures them, polling the
' device stand-in (stubs/ModbusDevice) on a loopback address at port 502.
Public Class DriversModbusTests
    Implements IDisposable

    ''' <summary>
    ''' A new Nodes container exists for each test instance and is disposed in Dispose.
    ''' </summary>
    Private ReadOnly _nodes As New CALRAVEL.Nodes.Nodes
    Private _device As Process

    ''' <summary>
    ''' Walks up from the output directory until the stub script is found, so the path does not
    ''' depend on how deep the build output sits.
    ''' </summary>
    Private Sub StartDevice(ByVal model As String, ByVal ip As String)
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "stubs/ModbusDevice/modbus_device.py"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Dim psi As New ProcessStartInfo("python3", """" & Path.Combine(dir, "stubs/ModbusDevice/modbus_device.py") & """ " & model & " " & ip)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        _device = Process.Start(psi)
        ' Blocks until the stub prints its first line, so polling does not start before the stub
        ' reports it is listening.
        Assert.StartsWith("listening", _device.StandardOutput.ReadLine())
    End Sub

    ' Adds the node, then one channel, and polls it until it has a value or an error.
    Private Function Poll(ByVal driverFile As String, ByVal ip As String, ByVal model As String, ByVal ParamArray ids() As String) As Var()
        Dim cfg As New NetConfig
        ' FilePath ends in exactly one "/", so FileName can be appended to it.
        cfg.Assembly.FilePath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
        cfg.Assembly.FileName = driverFile
        cfg.Port.Type = PORT_TYPE.PT_TCP
        cfg.Port.Address = ip & ":502"
        _nodes.Add(cfg)
        Dim vars As New List(Of Var)
        For Each id As String In ids
            Dim a As New VarAddress
            a.NetConfig = cfg
            a.DeviceModel = model
            a.DeviceAddress = "1"
            a.ID = id
            ' Every id is added as a var of device address "1" on the same node config, and the
            ' returned Var objects are collected.
            vars.Add(_nodes.Add(a))
        Next
        ' The node goes online only after all vars are added, and VarMon is set to VM_CHANGED
        ' afterwards.
        _nodes.Online = True
        For Each v As Var In vars
            v.VarMon = VAR_MON.VM_CHANGED
        Next
        ' Checks every 50 ms for up to 20 seconds. It returns when each var has a valid value or
        ' an exception, or when the deadline passes; it never throws on timeout.
        Dim until As Date = Now.AddSeconds(20)
        Do Until vars.All(Function(v) v.ValueIsValid OrElse v.Exception IsNot Nothing) OrElse Now > until
            Thread.Sleep(50)
        Loop
        Return vars.ToArray()
    End Function

    ' A value of the same device as v, read from Nodes.Vars.
    Private Function Value(ByVal v As Var, ByVal id As String) As Double
        ' Sets the ID on the address taken from v and looks the var up in _nodes.Vars by
        ' FullAddress.
        Dim a As VarAddress = v.Address
        a.ID = id
        Return CDbl(_nodes.Vars.Item(a.FullAddress).Value)
    End Function

    <Fact>
    Public Sub PowerMeterFloatsArePolledLowWordFirst()
        ' Each test uses its own loopback address, so a running stub and the tests with no device
        ' never share a listener.
        StartDevice("powermeter", "127.0.0.2")
        Dim v As Var = Poll("PowerMeterWrapperLib.dll", "127.0.0.2", "DM_POWERMETER", "VAR_LINEVOLTAGE_IN1")(0)
        Assert.True(v.ValueIsValid)
        ' Adding one var of this model is expected to leave 36 vars in the collection.
        Assert.Equal(36, _nodes.Vars.Cast(Of Var).Count())
        Dim v1 As Double = Value(v, "VAR_LINEVOLTAGE_IN1"), v2 As Double = Value(v, "VAR_LINEVOLTAGE_IN2"), v3 As Double = Value(v, "VAR_LINEVOLTAGE_IN3")
        Assert.InRange(v1, 227.0, 233.0)
        ' The average must equal the mean of the three line voltages to two decimal places.
        Assert.Equal((v1 + v2 + v3) / 3, Value(v, "VAR_LINEVOLTAGE_AVERAGE"), 2)
        Assert.InRange(Value(v, "VAR_FREQUENCY"), 49.9, 50.1)
        Assert.Equal(0.85, Value(v, "VAR_POWERFACTOR_IN2"), 5)
        Assert.Equal(240.0, Value(v, "VAR_VOLTAGEPHASEANGLE_IN3"), 5)
    End Sub

    <Fact>
    Public Sub PowerMeterWithoutDeviceReportsDriverTimeout()
        ' No stub is started at this address, so nothing answers and the poll ends when the var
        ' gets an exception.
        Dim v As Var = Poll("PowerMeterWrapperLib.dll", "127.0.0.4", "DM_POWERMETER", "VAR_FREQUENCY")(0)
        Assert.False(v.ValueIsValid)
        Assert.Equal(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT, v.Exception.ErrCode)
        Assert.Equal(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT, _nodes.Item(v.Address.NodeAddress).Driver.ErrorNumber)
    End Sub

    <Fact>
    Public Sub VR18ValuesAreScaledByTheirDecimals()
        StartDevice("vr18", "127.0.0.3")
        Dim vars As Var() = Poll("VR18WrapperLib.dll", "127.0.0.3", "DM_VR18", "VAR_ANALOGINPUT_2", "VAR_TOTALIZER_7", "VAR_DIGITALINPUT_1")
        Assert.All(vars, Sub(x) Assert.True(x.ValueIsValid))
        Dim v As Var = vars(0)
        Dim a1 As Double = Value(v, "VAR_ANALOGINPUT_1"), a2 As Double = Value(v, "VAR_ANALOGINPUT_2")
        Assert.InRange(a1, 95.0, 105.0)
        ' VR18 values are checked for their decimals: input 1 must be whole, and input 2 must have
        ' one decimal place (rounding it to one place leaves it unchanged to four places).
        Assert.Equal(Math.Round(a1), a1)
        Assert.InRange(a2, 105.0, 115.0)
        Assert.Equal(Math.Round(a2, 1), a2, 4)
        Assert.InRange(Value(v, "VAR_MATH_1"), -51.0, -49.0)
        Assert.InRange(Value(v, "VAR_TOTALIZER_1"), 7000.0, 7100.0)
        Assert.InRange(Value(v, "VAR_TOTALIZER_7"), 760.0, 770.0)
        Assert.Equal(1.0, Value(v, "VAR_DIGITALINPUT_1"))
        Assert.Equal(0.0, Value(v, "VAR_DIGITALINPUT_9"))
        Assert.Equal(1.0, Value(v, "VAR_DIGITALOUTPUT_8"))
    End Sub

    <Fact>
    Public Sub VR18WithoutDeviceReportsDriverTimeout()
        Dim v As Var = Poll("VR18WrapperLib.dll", "127.0.0.5", "DM_VR18", "VAR_COUNTER_1")(0)
        Assert.False(v.ValueIsValid)
        Assert.Equal(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT, v.Exception.ErrCode)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The file names are built from the node addresses while the nodes are still present,
        ' before _nodes is disposed.
        Dim files = _nodes.Cast(Of CALRAVEL.Nodes.Node).Select(Function(n) n.Address & ".xml").ToList()
        _nodes.Dispose()
        If _device IsNot Nothing Then
            ' The stub process is killed and awaited before the node files are deleted.
            _device.Kill()
            _device.WaitForExit()
        End If
        For Each f In files
            If File.Exists(f) Then File.Delete(f)
        Next
    End Sub
End Class
