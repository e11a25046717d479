Imports System.IO
Imports System.Threading
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Globals
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.Tasks
Imports StruttureDati.Datalogger
Imports Xunit

Public Class CALRAVELTests

    ''' <summary>
    ''' Builds an address whose NetConfig points at this test assembly, where TestNode lives, with
    ''' device model DM_TEST and device address 5.
    ''' </summary>
    Private Shared Function Address(ByVal port As String, ByVal id As String) As VarAddress
        Dim cfg As New NetConfig
        Dim asm As String = GetType(TestNode).Assembly.Location
        cfg.Assembly.FilePath = Path.GetDirectoryName(asm) & Path.DirectorySeparatorChar
        cfg.Assembly.FileName = Path.GetFileName(asm)
        cfg.Port.Type = PORT_TYPE.PT_TCP
        cfg.Port.Address = port
        Dim a As New VarAddress
        a.NetConfig = cfg
        a.DeviceModel = "DM_TEST"
        a.DeviceAddress = "5"
        a.ID = id
        Return a
    End Function

    ''' <summary>
    ''' Init with Nothing as parent gives a device that tests drive directly, with no node around
    ''' it.
    ''' </summary>
    Private Shared Function LoneDevice() As TestDevice
        Dim dev As New TestDevice
        dev.Init(Nothing, Address("127.0.0.1:502", "1"))
        Return dev
    End Function

    <Fact>
    Public Sub AddressStringsJoinTheirParts()
        Dim a As VarAddress = Address("127.0.0.1:502", "V1")
        Dim f As String = a.NetConfig.Assembly.FileName
        ' FullAddress joins every part with à and FullFriendlyAddress with _, while NodeAddress
        ' stops after the port, so vars on one port share a node.
        Assert.Equal(f & "3à127.0.0.1:502àDM_TESTà5àV1", a.FullAddress)
        Assert.Equal(f & "3_127.0.0.1:502_DM_TEST_5_V1", a.FullFriendlyAddress)
        Assert.Equal(f & "à3à127.0.0.1:502", a.NodeAddress)
    End Sub

    <Fact>
    Public Sub ErrorCodesHaveTheirMessages()
        ' The message is the code's text, a newline, then the address in brackets.
        Assert.Equal("Unsupported Variable" & Environment.NewLine & "(address: X)", New CALRAVELException(CType(-2147219983, CALRAVEL_ERR), "X").Message)
    End Sub

    <Fact>
    Public Sub VarValueValidityAndForcedAge()
        Dim v As Var = LoneDevice().Vars.ItemFromID(CShort(1))
        Dim drv As Internal.iVarToDriver = v
        ' With a 60-second interval the value counts as old before any arrives, and as fresh right
        ' after SetVarValue.
        v.VarMon = VAR_MON.VM_CHANGED
        v.Interval = 60
        Thread.Sleep(5)
        Assert.True(v.PolledValueIsOld)
        drv.SetVarValue(5)
        drv.SetVarValue(6)
        Assert.Equal(6, v.Value)
        Assert.True(v.ValueIsValid)
        Assert.False(v.PolledValueIsOld)
        ' Setting Exception makes the value invalid and forcing PolledValueIsOld marks it old; the
        ' next SetVarValue clears both.
        v.Exception = New CALRAVELException(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
        Assert.False(v.ValueIsValid)
        v.PolledValueIsOld = True
        Assert.True(v.PolledValueIsOld)
        drv.SetVarValue(7)
        Assert.True(v.ValueIsValid)
        Assert.False(v.PolledValueIsOld)
    End Sub

    <Fact>
    Public Sub VarValueGetsOldAfterItsInterval()
        Dim v As Var = LoneDevice().Vars.ItemFromID(CShort(2))
        Dim drv As Internal.iVarToDriver = v
        v.VarMon = VAR_MON.VM_CHANGED
        ' A 0.3-second interval, so after 500 ms, past 300, the value is old.
        v.Interval = 0.3
        drv.SetVarValue(1)
        drv.SetVarValue(2)
        Assert.False(v.PolledValueIsOld)
        Thread.Sleep(500)
        Assert.True(v.PolledValueIsOld)
    End Sub

    <Fact>
    Public Sub DeviceKeepsOneWindowUntilItIsDisposed()
        Dim dev As TestDevice = LoneDevice()
        Dim w As TestWindow = CType(dev.DeviceWindow, TestWindow)
        ' DeviceWindow gives the same window while it lives; its title starts with the device
        ' model.
        Assert.Same(w, dev.DeviceWindow)
        Assert.Equal("DM_TEST", w.Text.Split(" "c)(0))
        dev.DeviceWindow.Show()
        ' With KeepOpen set, Close leaves the window shown; without it the window is disposed and
        ' the next access builds a new one.
        w.KeepOpen = True
        dev.DeviceWindow.Close()
        Assert.True(w.Visible)
        w.KeepOpen = False
        dev.DeviceWindow.Close()
        Assert.True(w.IsDisposed)
        Assert.NotSame(w, dev.DeviceWindow)
    End Sub

    <Fact>
    Public Sub ReadOnlyVarRefusesWrites()
        Dim v As Var = LoneDevice().Vars.ItemFromID(CShort(1))
        ' Var 1 starts read-only, so Write throws; ReadAndWriteRunThroughTheNodeThread enables
        ' writing before it writes.
        Assert.Throws(Of Exception)(Function() v.Write(New ArrayList From {1}))
    End Sub

    <Fact>
    Public Sub LinkedReadTakesTheResultWithoutAskingTheDevice()
        Dim dev As TestDevice = LoneDevice()
        Dim v As Var = dev.Vars.ItemFromID(CShort(1))
        Dim t1 As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, dev, v, Nothing)
        Dim t2 As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, dev, v, Nothing)
        ' t2 takes t1's result through the link: the device is asked once, and both the command
        ' and the var get the 42 the device holds for var 1.
        t1.RunSync()
        t2.ReadLinkedResult(t1)
        t2.RunSync()
        Assert.Equal(1, dev.Requests)
        Assert.True(t2.Command.Success)
        Assert.Equal(42, t2.Command.RtnArgs(0))
        Assert.Equal(42, v.Value)
    End Sub

    <Fact>
    Public Sub LinkedReadPassesAFailedReadOnToItsVar()
        Dim dev As TestDevice = LoneDevice()
        ' Without memory cell 1, t1's read fails; the link hands that same exception object to v2,
        ' though v2 is another var.
        dev.Memory.Remove(1)
        Dim v2 As Var = dev.Vars.ItemFromID(CShort(2))
        Dim t1 As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, dev, dev.Vars.ItemFromID(CShort(1)), Nothing)
        Dim t2 As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, dev, v2, Nothing)
        t1.RunSync()
        t2.ReadLinkedResult(t1)
        Assert.Same(t1.Command.Exception, v2.Exception)
    End Sub

    <Fact>
    Public Sub QueueAbortsOnlyTheTasksOfOneDevice()
        Dim devA As TestDevice = LoneDevice()
        Dim devB As New TestDevice
        Dim other As VarAddress = Address("127.0.0.1:502", "1")
        other.DeviceAddress = "6"
        devB.Init(Nothing, other)
        Dim q As New CALRAVEL.Nodes.Tasks.TaskQueue
        Dim ta As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, devA, devA.Vars.ItemFromID(CShort(1)), Nothing)
        Dim tb As New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, devB, devB.Vars.ItemFromID(CShort(1)), Nothing)
        q.Enqueue(New CALRAVEL.Nodes.Tasks.TaskExecution(ta, TASK_PRIORITY.TASK_PRIORITY_NORMAL, 0, True))
        ' The high-priority task goes ahead of the normal one already queued.
        q.Enqueue(New CALRAVEL.Nodes.Tasks.TaskExecution(tb, TASK_PRIORITY.TASK_PRIORITY_HIGH, 0, True))
        Assert.Same(tb, q.Item(0).Task)
        ' Only tasks of device address 5 are aborted: devB's task at address 6 stays, devA's var
        ' gets the error, and devA is never asked.
        q.AbortTasks(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED, "5")
        Assert.Equal(1, q.Count)
        Assert.Same(tb, q.Item(0).Task)
        Assert.Equal(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED, devA.Vars.ItemFromID(CShort(1)).Exception.ErrCode)
        Assert.Equal(0, devA.Requests)
    End Sub

    <Fact>
    Public Sub QueueAbortGoesOnWhenATaskIsDequeuedMidWay()
        Dim dev As TestDevice = LoneDevice()
        Dim q As New CALRAVEL.Nodes.Tasks.TaskQueue
        Dim tasks As TestTask() = {1S, 2S, 3S}.Select(Function(id) New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, dev, dev.Vars.ItemFromID(id), Nothing)).ToArray()
        For Each t As TestTask In tasks
            q.Enqueue(New CALRAVEL.Nodes.Tasks.TaskExecution(t, TASK_PRIORITY.TASK_PRIORITY_NORMAL, 0, True))
        Next
        ' Cancelling the last task takes the first one off the queue while the abort walks it.
        AddHandler tasks(2).Complete, Sub(args) q.Dequeue()
        ' Count 0 and var 2's error show the abort neither stops nor skips a task when the queue
        ' shrinks under it.
        q.AbortTasks(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED, "5")
        Assert.Equal(0, q.Count)
        Assert.Equal(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED, dev.Vars.ItemFromID(CShort(2)).Exception.ErrCode)
    End Sub
End Class

' One node loaded from this assembly, the way the main program adds a channel.
Public Class CALRAVELNodeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test has its own Nodes and its own port
    ''' name.
    ''' </summary>
    Private ReadOnly _nodes As New CALRAVEL.Nodes.Nodes
    ''' <summary>
    ''' A unique port name gives each test's node its own address and so its own settings file,
    ''' which Dispose deletes.
    ''' </summary>
    Private ReadOnly _port As String = "T" & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' Info may arrive from the node thread, so both adding and reading lock the list.
    ''' </summary>
    Private ReadOnly _info As New List(Of String)

    Public Sub New()
        AddHandler _nodes.Info, Sub(sender As Object, e As CALRAVEL.Nodes.InfoNodeEventArgs)
                                    SyncLock _info
                                        _info.Add(e.Msg)
                                    End SyncLock
                                End Sub
    End Sub

    Private Function AddVar(ByVal id As String, Optional ByVal simulating As Boolean = False) As Var
        Dim cfg As New NetConfig
        ' Unlike Address, no port type is set here; simulating makes the node generate the values
        ' itself.
        cfg.Simulating = simulating
        Dim asm As String = GetType(TestNode).Assembly.Location
        cfg.Assembly.FilePath = Path.GetDirectoryName(asm) & Path.DirectorySeparatorChar
        cfg.Assembly.FileName = Path.GetFileName(asm)
        cfg.Port.Address = _port
        Dim a As New VarAddress
        a.NetConfig = cfg
        a.DeviceModel = "DM_TEST"
        a.DeviceAddress = "5"
        a.ID = id
        ' Add finds or creates the node and device for the address and returns the Var.
        Return _nodes.Add(a)
    End Function

    <Fact>
    Public Sub AddingAChannelFillsTheNodeAndNodesVars()
        Dim v As Var = AddVar("1")
        Dim node As CALRAVEL.Nodes.Node = _nodes.Item(v.Address.NodeAddress)
        Assert.IsType(Of TestNode)(node)
        Assert.Same(v, _nodes.Vars.Item(v.Address.FullAddress))
        ' Adding one var brings in all three vars of the device, both in the node and in
        ' _nodes.Vars.
        Assert.Equal(3, node.Vars.Cast(Of Var).Count())
        Assert.Equal(3, _nodes.Vars.Cast(Of Var).Count())
        Assert.True(v.Parent.Connected)
        Assert.Same(v.Parent, node.Devices.Item("5"))
        ' A second var of the same device reuses that device.
        Assert.Same(v.Parent, AddVar("2").Parent)
    End Sub

    <Fact>
    Public Sub ReadAndWriteRunThroughTheNodeThread()
        Dim v As Var = AddVar("1")
        ' Going online starts the node thread; Read returns at once and is waited on for up to 10
        ' seconds.
        _nodes.Online = True
        Dim ar As TaskAsyncResult = v.Read(Nothing)
        Assert.True(ar.AsyncWaitHandle.WaitOne(10000))
        Assert.True(ar.Success)
        Assert.Equal(42, v.Value)
        ' Var 1 stays read-only until read and write are declared supported.
        CType(v, Internal.iVarToDriver).SetVarValueOpeSupported(VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)
        ar = v.Write(New ArrayList From {99})
        Assert.True(ar.AsyncWaitHandle.WaitOne(10000))
        Assert.Equal(99, v.Value)
        ' The written value reaches the device's memory cell 1.
        Assert.Equal(99, CType(v.Parent, TestDevice).Memory(1))
        SyncLock _info
            Assert.Contains(_info, Function(m) m.EndsWith(" CONNECTED"))
        End SyncLock
    End Sub

    <Fact>
    Public Sub MonitoredVarIsPolled()
        Dim v As Var = AddVar("2")
        _nodes.Online = True
        ' Monitoring makes the node poll var 2; the loop checks every 50 ms for up to 10 seconds
        ' for the device's 7.
        v.VarMon = VAR_MON.VM_CHANGED
        Dim until As Date = Now.AddSeconds(10)
        Do While Not Equals(v.Value, 7) AndAlso Now < until
            Thread.Sleep(50)
        Loop
        Assert.Equal(7, v.Value)
    End Sub

    <Fact>
    Public Sub SimulatingNodeGeneratesItsVarsValues()
        Dim v As Var = AddVar("1", True)
        ' A 0.1-second interval makes generated values come quickly; simulated values are Single
        ' within [-15, 15], unlike the device's Integers.
        v.Interval = 0.1
        _nodes.Online = True
        v.VarMon = VAR_MON.VM_CHANGED
        Dim until As Date = Now.AddSeconds(10)
        Do While Not TypeOf v.Value Is Single AndAlso Now < until   ' the device itself answers Integers
            Thread.Sleep(50)
        Loop
        Assert.InRange(CSng(v.Value), -15.0F, 15.0F)
    End Sub

    <Fact>
    Public Sub DataloggerProgressLivesInTheNodeSettings()
        Dim v As Var = AddVar("3")
        Dim drv As Internal.iVarToDriver = v
        Dim node As CALRAVEL.Nodes.Node = _nodes.Item(v.Address.NodeAddress)
        ' Setting the progress writes it to the node's settings file, read back here through a
        ' separate XMLSettings under FullAddress/LastEEpromReaded.
        drv.DLlastEEPROMReadedEx = 77
        Dim saved As New Peldedor.Galvalia.Config.XMLSettings(node.Address & ".xml", False)
        Dim n As Integer
        saved.GetSetting(v.Address.FullAddress & "/LastEEpromReaded", 0, n)
        Assert.Equal(77, n)

        ' Enabling the datalogger loads the progress from the node's settings, 55 here, and the
        ' start time reads 1 Jan 2000.
        node.Settings.PutSetting(v.Address.FullAddress & "/LastEEpromReaded", 55)
        v.Datalogger.Enabled = True
        Assert.Equal(55, drv.DLlastEEPROMReadedEx)
        Assert.Equal(New Date(2000, 1, 1), drv.DLlastStartDateTimeReaded)
    End Sub

    <Fact>
    Public Sub DataloggerBlocksComeOutInOrder()
        Dim v As Var = AddVar("3")
        Dim drv As Internal.iVarToDriver = v
        Dim b1 As New DLBlock(Now, 1)
        b1.Enqueue(New DLEntry(Now, 1.5))
        Dim b2 As New DLBlock(Now, 1)
        drv.EnqueueDataLoggerBlock(b1)
        ' Nothing is not kept in the queue, so b2 comes out right after b1.
        drv.EnqueueDataLoggerBlock(Nothing)
        drv.EnqueueDataLoggerBlock(b2)
        Assert.True(v.Datalogger.Blocks.Read())
        Assert.Same(b1, v.Datalogger.Blocks.Dequeue())
        Assert.Same(b2, v.Datalogger.Blocks.Dequeue())
        ' Read is False once the queue is empty, and Dequeue then throws with
        ' CALRAVEL_VAR_DATALOGGERNOTSUPPORTED.
        Assert.False(v.Datalogger.Blocks.Read())
        Dim ex = Assert.Throws(Of CALRAVELException)(Function() v.Datalogger.Blocks.Dequeue())
        Assert.Equal(CALRAVEL_ERR.CALRAVEL_VAR_DATALOGGERNOTSUPPORTED, ex.ErrCode)
        ' Var 1 has no datalogger, so even reading the property throws.
        Assert.Throws(Of CALRAVELException)(Function() AddVar("1").Datalogger)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' File names are taken before Dispose, while the nodes and their addresses are still
        ' there.
        Dim files = _nodes.Cast(Of CALRAVEL.Nodes.Node).Select(Function(n) n.Address & ".xml").ToList()
        _nodes.Dispose()
        For Each f In files
            If File.Exists(f) Then File.Delete(f)
        Next
    End Sub
End Class
