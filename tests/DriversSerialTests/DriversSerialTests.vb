Imports System.IO
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.Tasks
Imports Xunit

' D9111 (D9111WrapperLib) through the GSM modem stand-in: alarms come as SMS, outputs go out as SMS.
Public Class D9111Tests
    Private Shared ReadOnly Library As Type = GetType(D9111WrapperLib.D9111Nodes.NodeD9111)
    Private Const Phone As String = "+393330001111"

    Private Shared Function Inbox() As String
        Dim f As String = Path.GetTempFileName()
        File.WriteAllLines(f, {Phone & "|CHS H-L-----", "+390000|CHS HHHHHHHH", Phone & "|Swi:Open:Clos:Open:Open:Open:Open:Open:Open"})
        Return f
    End Function

    <Fact>
    Public Sub AlarmSmsArePolledIntoNodesVars()
        Using d As New SerialDevice("d9111", "RECORD", Inbox())
            Dim h1 As Var = d.AddVar(Library, "DM_D9111", Phone, "VAR_ANALOGINPUT_H_1")
            d.Nodes.Online = True
            ' Monitoring is turned on only after the node is online, and the wait below allows 30
            ' s instead of WaitFor's default 15.
            h1.VarMon = VAR_MON.VM_CHANGED
            Assert.True(SerialDevice.WaitFor(Function() h1.PolledValueAcquired, 30))
            ' Builds a sibling var's key by replacing the ID inside h1's full address, so it works
            ' only while that address text contains the ID.
            Dim v = Function(id As String) d.Nodes.Vars.Item(h1.Address.FullAddress.Replace("VAR_ANALOGINPUT_H_1", id)).Value
            ' Values come back as Object, so each is converted with CInt and the two integer
            ' sequences are compared in order; the test expects H_2 to stay 0 even though the
            ' message from the other number is all H.
            Assert.Equal({1, 0, 0, 1, 0, 1}, {v("VAR_ANALOGINPUT_H_1"), v("VAR_ANALOGINPUT_H_2"), v("VAR_ANALOGINPUT_L_1"), v("VAR_ANALOGINPUT_L_3"), v("VAR_DIGITALINPUT_1"), v("VAR_DIGITALINPUT_2")}.Select(Function(o) CInt(o)))
        End Using
    End Sub

    <Fact>
    Public Sub OutputWriteSendsTheSetDopSms()
        Using d As New SerialDevice("d9111", "RECORD", Inbox())
            Dim out3 As Var = d.AddVar(Library, "DM_D9111", Phone, "VAR_DIGITALOUTPUT_3")
            d.Nodes.Online = True
            ' The write takes its values as an ArrayList, here a single True, and returns a
            ' TaskAsyncResult whose wait handle signals when the driver has finished.
            Dim ar As TaskAsyncResult = out3.Write(New ArrayList From {True})
            Assert.True(ar.AsyncWaitHandle.WaitOne(30000))
            Assert.True(ar.Success, If(ar.Error Is Nothing, "", ar.Error.ToString()))
            ' Exactly one SMS is expected in the record file, as one JSON line; in "SET-DOP
            ' 00100000" only the third position is 1, matching VAR_DIGITALOUTPUT_3.
            Assert.Equal({"{""number"": """ & Phone & """, ""text"": ""SET-DOP 00100000""}"}, d.Recorded())
            ' After a successful write the var also holds the written value.
            Assert.Equal(True, out3.Value)
        End Using
    End Sub

    <Fact>
    Public Sub SilentModemTimesOut()
        Using d As New SerialDevice("d9111", "RECORD", Inbox(), "mute")
            Dim h1 As Var = d.AddVar(Library, "DM_D9111", Phone, "VAR_ANALOGINPUT_H_1")
            ' A 300 ms read timeout with no retry keeps the expected failure far inside the 30 s
            ' wait.
            h1.ProtocolConfig.Timeouts.ReadTimeoutMsecs = 300
            h1.ProtocolConfig.Timeouts.Retry = 0
            d.Nodes.Online = True
            Dim ar As TaskAsyncResult = h1.Read(Nothing)
            Assert.True(ar.AsyncWaitHandle.WaitOne(30000))
            Assert.False(ar.Success)
            ' CType throws if Error is not a CALRAVELException, so a failure of another kind fails
            ' the test instead of comparing a wrong code.
            Assert.Equal(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT, CType(ar.Error, CALRAVELException).ErrCode)
        End Using
    End Sub
End Class

' Smart1 Wired (Smart1Wired) through the RS-485 bus stand-in.
Public Class Smart1WiredTests
    Private Shared ReadOnly Library As Type = GetType(Smart1Wired.NodesSmart1Wired.NodeSM1W)

    <Fact>
    Public Sub ProbeTemperatureIsPolledAndDecodedFromThePicFloat()
        Using d As New SerialDevice("sm1w", "RECORD")
            Dim t As Var = d.AddVar(Library, "DM_ANALOG_PROBE", "5", "VAR_TEMPERATURE")
            d.Nodes.Online = True
            t.VarMon = VAR_MON.VM_CHANGED
            Assert.True(SerialDevice.WaitFor(Function() t.PolledValueAcquired))
            ' The probe's value is looked up by full address in Nodes.Vars and compared with 23.5
            ' given as a Single.
            Assert.Equal(23.5F, d.Nodes.Vars.Item(t.Address.FullAddress).Value)
        End Using
    End Sub

    <Fact>
    Public Sub RelayWriteReachesTheBusAndReadsBack()
        Using d As New SerialDevice("sm1w", "RECORD")
            Dim r2 As Var = d.AddVar(Library, "DM_RELE", "7", "VAR_RELE_2")
            ' The module registers as the relay model.
            Assert.Equal("DM_RELE", r2.Parent.DeviceModel)
            ' The device model is also expected to be registered as enumeration value 3.
            Assert.Equal(3, r2.Parent.EnumDeviceModel)
            d.Nodes.Online = True
            ' Three values are written for VAR_RELE_2, True, False and 0; the single recorded
            ' frame below carries the device address 7 and four data values.
            Dim ar As TaskAsyncResult = r2.Write(New ArrayList From {True, False, 0})
            Assert.True(ar.AsyncWaitHandle.WaitOne(15000))
            Assert.True(ar.Success, If(ar.Error Is Nothing, "", ar.Error.ToString()))
            Assert.Equal({"{""address"": 7, ""code"": 24, ""data"": [1, 0, 1, 0]}"}, d.Recorded())
            ' A second var of the same device is added and read; r2 is then still expected to hold
            ' True after the read-back.
            ar = d.AddVar(Library, "DM_RELE", "7", "VAR_RELE_1").Read(Nothing)
            Assert.True(ar.AsyncWaitHandle.WaitOne(15000))
            Assert.Equal(True, r2.Value)
        End Using
    End Sub

    <Fact>
    Public Sub InputByteReadGivesTheByteItself()
        Using d As New SerialDevice("sm1w", "RECORD")
            Dim b As Var = d.AddVar(Library, "DM_DIGITAL_7_IN", "9", "VAR_INPUTBYTE")
            d.Nodes.Online = True
            Dim ar As TaskAsyncResult = b.Read(Nothing)
            Assert.True(ar.AsyncWaitHandle.WaitOne(15000))
            Assert.True(ar.Success, If(ar.Error Is Nothing, "", ar.Error.ToString()))
            ' CInt makes the check independent of the numeric type the value is boxed as.
            Assert.Equal(37, CInt(b.Value))
        End Using
    End Sub

    <Fact>
    Public Sub SilentBusTimesOut()
        Using d As New SerialDevice("sm1w", "RECORD", "mute")
            Dim fw As Var = d.AddVar(Library, "DM_ANALOG_PROBE", "5", "VAR_FIRMWARE_VERSION")
            fw.ProtocolConfig.Timeouts.ReadTimeoutMsecs = 200
            ' With a 200 ms timeout and one retry the reply waits add up to well under a second,
            ' far inside the 15 s wait.
            fw.ProtocolConfig.Timeouts.Retry = 1
            d.Nodes.Online = True
            Dim ar As TaskAsyncResult = fw.Read(Nothing)
            Assert.True(ar.AsyncWaitHandle.WaitOne(15000))
            Assert.False(ar.Success)
            Assert.Equal(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT, CType(ar.Error, CALRAVELException).ErrCode)
        End Using
    End Sub

    <Fact>
    Public Sub BusGoneWhileAwaitingTheReplyFailsTheRead()
        Using d As New SerialDevice("sm1w", "RECORD", "mute")
            Dim fw As Var = d.AddVar(Library, "DM_ANALOG_PROBE", "5", "VAR_FIRMWARE_VERSION")
            fw.ProtocolConfig.Timeouts.ReadTimeoutMsecs = 10000
            fw.ProtocolConfig.Timeouts.Retry = 0
            d.Nodes.Online = True
            Dim ar As TaskAsyncResult = fw.Read(Nothing)
            ' By then the request is out and its reply awaited.
            Threading.Thread.Sleep(2000)
            d.Unplug()
            Assert.True(ar.AsyncWaitHandle.WaitOne(15000))
            Assert.False(ar.Success)
        End Using
    End Sub
End Class

' LORROTEC1400 (PrivoTro) through the analyser stand-in streaming frames.
Public Class Lorrotec1400Tests
    Private Shared ReadOnly Library As Type = GetType(PrivoTro.NodesLORROTEC.NodeLORROTEC)

    ''' <summary>
    ''' Writes one frame to a temporary file: a "--&gt;" line, 21 field lines and a "&lt;--" line,
    ''' each ending in CRLF; the date is the fifth field and comes from the argument so that a bad
    ''' date can be injected. The tests read O2 as 3.2, NOx as 45.2 and efficiency as 93.5, the last
    ''' field.
    ''' </summary>
    Private Shared Function Frames(ByVal dateText As String) As String
        Dim f As String = Path.GetTempFileName()
        File.WriteAllText(f, "-->" & vbCrLf & String.Join(vbCrLf, {"1", "Methane", "ppm", "45.2", dateText, "10:15:30", "1", "60", "21.5", "3.2", "0", "12", "0", "1.5", "40.1", "0.12", "145.6", "9.8", "6.5", "17.9", "93.5"}) & vbCrLf & "<--" & vbCrLf)
        Return f
    End Function

    <Fact>
    Public Sub FrameValuesReachNodesVars()
        Using d As New SerialDevice("lorrotec", Frames("15.03.2024"))
            Dim o2 As Var = d.AddVar(Library, "Model1400", "1", "VAR_O2")
            Dim eta As Var = d.AddVar(Library, "Model1400", "1", "VAR_EFFICIENCY")
            d.Nodes.Online = True
            ' Equals compares the boxed values, so the wait ends only when Value is a Double equal
            ' to 93.5; the O2 lookup by full address then checks the same frame through
            ' Nodes.Vars.
            Assert.True(SerialDevice.WaitFor(Function() Equals(eta.Value, 93.5)))
            Assert.Equal(3.2, d.Nodes.Vars.Item(o2.Address.FullAddress).Value)
            Assert.Equal(93.5, eta.Value)
        End Using
    End Sub

    <Fact>
    Public Sub SimulatorReplaysTheSampleFile()
        Using d As New SerialDevice("lorrotec", Frames("15.03.2024"))
            ' AddVar copies Simulating into the NetConfig when the var is added, so the flag must
            ' be set before that call.
            d.Simulating = True
            Dim nox As Var = d.AddVar(Library, "Model1400", "1", "VAR_NOx")
            d.Nodes.Online = True
            ' The simulated run gets 30 s instead of the default 15.
            Assert.True(SerialDevice.WaitFor(Function() Equals(nox.Value, 45.2), 30))
        End Using
    End Sub

    ' A block that cannot be parsed is dropped, and the block after it is read.
    <Fact>
    Public Sub FrameAfterABadFrameIsRead()
        ' The bad-date block is written first and a good block is appended to the same file, so O2
        ' can only become 3.2 if parsing goes on past the failed block.
        Dim f As String = Frames("32.13.2024")
        File.AppendAllText(f, File.ReadAllText(Frames("15.03.2024")))
        Using d As New SerialDevice("lorrotec", f)
            Dim o2 As Var = d.AddVar(Library, "Model1400", "1", "VAR_O2")
            d.Nodes.Online = True
            Assert.True(SerialDevice.WaitFor(Function() Equals(o2.Value, 3.2)))
        End Using
    End Sub

    <Fact>
    Public Sub FrameWithABadDateIsTracedAndSetsNothing()
        Dim lines As New List(Of String)
        Dim listener As New Listener(lines)
        ' Trace listeners and the tracer flag are process-wide, so both are set here and undone in
        ' the Finally whatever the test's outcome.
        Trace.Listeners.Add(listener)
        Peldedor.Galvalia.NetTrace.Tracer.Enabled = True
        Try
            Using d As New SerialDevice("lorrotec", Frames("32.13.2024"))
                Dim o2 As Var = d.AddVar(Library, "Model1400", "1", "VAR_O2")
                d.Nodes.Online = True
                ' Waits for a traced line naming the driver's error; ToArray searches a copy of
                ' the list the listener fills.
                Assert.True(SerialDevice.WaitFor(Function() lines.ToArray().Any(Function(l) l.Contains("Error DriverTag.LORROTEC1400Driver"))))
                ' CDbl of Nothing is 0 in Visual Basic, so this holds whether the var was never
                ' set or was set to zero.
                Assert.Equal(0.0, CDbl(o2.Value))
            End Using
        Finally
            Peldedor.Galvalia.NetTrace.Tracer.Enabled = False
            Trace.Listeners.Remove(listener)
        End Try
    End Sub

    ' The window's closing question ("The data export will be stopped") is answered OK: the export
    ' file is then closed, with the frames it got.
    <Fact>
    Public Sub ClosingTheWindowStopsTheExport()
        Dim export As String = Path.GetTempFileName()
        Using d As New SerialDevice("lorrotec", Frames("15.03.2024"))
            Dim o2 As Var = d.AddVar(Library, "Model1400", "1", "VAR_O2")
            d.Nodes.Online = True
            Assert.True(SerialDevice.WaitFor(Function() Equals(o2.Value, 3.2)))
            Dim w As Form = CType(o2.Parent.DeviceWindow, Form)
            w.Show()
            ' The form's private _filename is set by reflection so that, once chkExport is
            ' checked, the export goes to the temporary file.
            w.GetType().GetField("_filename", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(w, export)
            CType(w.Controls.Find("chkExport", True)(0), CheckBox).Checked = True
            ' The driver reads the port every 2 seconds; the window's events are handled meanwhile.
            Dim until As Date = Now.AddSeconds(4.5)
            ' This test thread owns the window, so sleeping alone would leave its events waiting;
            ' DoEvents handles them between the 20 ms sleeps.
            Do While Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            ' A Windows Forms timer ticks on this thread, so it runs inside the message loop of
            ' the question that w.Close() shows, and setting DialogResult on each modal form
            ' closes it with OK.
            Dim answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = DialogResult.OK)
            answer.Start()
            w.Close()
            ' Stopped once Close has returned, so it cannot answer any later dialog.
            answer.Stop()
            Dim written As String = File.ReadAllText(export)
            Assert.StartsWith("Date Time", written)
            Assert.Contains(vbTab & "3.2", written)
        End Using
    End Sub

    ' The export line holds Losses, Excess Air and Eta in the header's order.
    <Fact>
    Public Sub ExportLineFollowsTheHeader()
        Dim export As String = Path.GetTempFileName()
        Using d As New SerialDevice("lorrotec", Frames("15.03.2024"))
            ' The parser is reached by reflection and held as Object, so its members below are
            ' bound at run time; here it is fed bytes directly instead of reading the port.
            Dim p As Object = Parser(d.AddVar(Library, "Model1400", "1", "VAR_O2"))
            p.ExportFileName = export
            p.AppendData1400(File.ReadAllBytes(Frames("15.03.2024")))
            ' The test relies on clearing the name to end the export before the file is read back.
            p.ExportFileName = ""
        End Using
        Dim lines As String() = File.ReadAllLines(export)
        Assert.EndsWith("Losses" & vbTab & "Excess Air" & vbTab & "Eta", lines(0))
        ' Worked example: the frame's last three fields, 6.5, 17.9 and 93.5, end the data line in
        ' the header's order Losses, Excess Air, Eta.
        Assert.EndsWith(vbTab & "6.5" & vbTab & "17.9" & vbTab & "93.5", lines(1))
    End Sub

    ' An export name that cannot be opened leaves the export off, and the next block is still read.
    <Fact>
    Public Sub UnopenableExportNameTurnsTheExportOff()
        Using d As New SerialDevice("lorrotec", Frames("15.03.2024"))
            Dim o2 As Var = d.AddVar(Library, "Model1400", "1", "VAR_O2")
            Dim p As Object = Parser(o2)
            ' A valid export file is set first, so the failing name below replaces an export that
            ' is already on.
            p.ExportFileName = Path.GetTempFileName()
            ' The directory is a fresh GUID that does not exist, so the file cannot be opened and
            ' the setter is expected to throw.
            Assert.ThrowsAny(Of Exception)(Sub() p.ExportFileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "x.txt"))
            p.AppendData1400(File.ReadAllBytes(Frames("15.03.2024")))
            Assert.Equal(3.2, o2.Value)
        End Using
    End Sub

    ' The driver's parser, fed here without the port.
    Private Shared Function Parser(ByVal v As Var) As Object
        ' Three Parent steps lead from the var to the object holding the Driver, which is kept as
        ' Object for late binding.
        Dim drv As Object = v.Parent.Parent.Parent.Driver
        ' Parser1400 is a non-public instance property, so it is read by reflection.
        Return drv.GetType().GetProperty("Parser1400", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(drv, Nothing)
    End Function

    Private Class Listener
        Inherits TraceListener
        Private ReadOnly _lines As List(Of String)
        Public Sub New(ByVal lines As List(Of String))
            _lines = lines
        End Sub
        ''' <summary>
        ''' Partial writes are ignored; only whole lines from WriteLine are collected.
        ''' </summary>
        Public Overrides Sub Write(ByVal message As String)
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
            ' The lock guards the shared list against WriteLine calls coming from threads other
            ' than the test's.
            SyncLock _lines
                _lines.Add(message)
            End SyncLock
        End Sub
    End Class
End Class

' Each library's device window opens for its device (run under xvfb-run).
Public Class DeviceWindowTests
    <Theory>
    <InlineData("d9111", "D9111WrapperLib.D9111Nodes.NodeD9111, D9111WrapperLib", "DM_D9111", "+39333", "VAR_DIGITALOUTPUT_1", "fD9111")>
    <InlineData("lorrotec", "PrivoTro.NodesLORROTEC.NodeLORROTEC, PrivoTro", "Model1400", "1", "VAR_O2", "fLORROTEC1400")>
    <InlineData("sm1w", "Smart1Wired.NodesSmart1Wired.NodeSM1W, Smart1Wired", "DM_PT100DL", "5", "VAR_TEMPERATURE", "fSM1WPT100DL")>
    <InlineData("sm1w", "Smart1Wired.NodesSmart1Wired.NodeSM1W, Smart1Wired", "DM_METEODL", "5", "VAR_METEO_TEMPERATURE", "fSM1WMeteo")>
    Public Sub DeviceWindowOpens(ByVal stub As String, ByVal node As String, ByVal model As String, ByVal device As String, ByVal id As String, ByVal form As String)
        Dim args As String() = If(stub = "sm1w", {stub, "RECORD"}, {stub, Path.GetTempFileName()})
        If stub = "d9111" Then args = {stub, "RECORD", Path.GetTempFileName()}
        Using d As New SerialDevice(args)
            ' With throwOnError True, Type.GetType fails the test at once if the
            ' assembly-qualified name cannot be loaded.
            Dim v As Var = d.AddVar(Type.GetType(node, True), model, device, id)
            Dim w As Form = CType(v.Parent.DeviceWindow, Form)
            w.Show()
            ' DoEvents lets the shown form handle its pending messages before its class name and
            ' visibility are checked.
            Application.DoEvents()
            Assert.Equal(form, w.GetType().Name)
            Assert.True(w.Visible)
            w.Close()
        End Using
    End Sub
End Class
