' Implements an analog power-meter device node that exposes 36 measurement vars: line and phase
' voltages, currents, frequency, active, reactive and apparent power, power factors and phase
' angles. ReadVar turns a read of any of these vars into a TaskPowerMeter and queues it with the
' grandparent node's driver. Given a read command, NetRequest calls ReadMainVariables, which sends
' one driver request through SimpleReadRequest and gets back an array of Singles. NetRequest then
' writes entries 0 to 35 of that array into the 36 vars in a fixed order, so one request refreshes
' every var whichever var was asked for. CreateVars builds the same 36 vars, either as plain vars
' or as simulated analog vars, all configured from the driver's default short operation. Init
' fills in the model, origin and name around the base initialisation.
Imports Peldedor.Calcara.Threading
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.DataLoggers
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Drivers
Imports PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices
Imports CALRAVEL.Nodes.TasksBase
Imports CALRAVEL.Alarm.Level
Imports CALRAVEL.Alarm
Imports System.Threading
Imports Peldedor.Galvalia.NetTrace
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Simulate
Imports PowerMeterWrapperLib.PowerMeterNodes.TasksPowerMeter


Namespace PowerMeterNodes.PowerMeterDevice

''' <summary>
''' The 36 var IDs are listed in four places that must stay in step: the two branches of CreateVars,
''' the case list in ReadVar, and the case list plus index mapping in NetRequest. An ID that is
''' created but missing from ReadVar's list makes every read of it throw ERR_UNSUPPORTED_VAR.
''' </summary>
Public Class DeviceAnalogPowerMeter
    Inherits Device

#Region " Tracing "
    ''' <summary>
    ''' Backing store for the Tracing property. Within this class only that getter reads it, and
    ''' ReadMainVariables calls Tracer.Trace without checking it.
    ''' </summary>
    Private m_bTracing As Boolean
#End Region
#Region " Members "
    ''' <summary>
    ''' Set once in Init from the string form of DM_POWERMETER and returned unchanged by
    ''' DeviceModel. It stays Nothing until Init runs.
    ''' </summary>
    Private _DeviceModel As String
    ''' <summary>
    ''' Numeric form of the same model, DM_POWERMETER stored as a Short, returned by
    ''' EnumDeviceModel.
    ''' </summary>
    Private _enumDeviceModel As Short
    ''' <summary>
    ''' String form of DO_FIELD, returned by DeviceOrigin. Like the two model fields it has no
    ''' setter, so Init is its only writer in this class.
    ''' </summary>
    Private _DeviceOrigin As String
#End Region
#Region " GUI "

#Region " Utilities "
#End Region

#Region " Constructor & Destructors "
#End Region

#Region " Events "
#End Region

#End Region
#Region " Public functions "
#End Region

#Region " Overrides "

    Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
    End Sub


    ''' <summary>
    ''' Reports whether two queued tasks count as linked reads. Only a pair in which both actions
    ''' are TA_POLL_VAR or TA_GET_VAR can return True; any other action on either side returns
    ''' False.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean


        Select Case task1.Command.Action
            Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_GET_VAR
                Select Case task2.Command.Action
                    Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_GET_VAR
                        ' Both var IDs are read here, but neither changes the result below.
                        Dim id1 As VARS_POWERMETER = task1.Command.Var.Address.EnumID
                        Dim id2 As VARS_POWERMETER = task2.Command.Var.Address.EnumID
                        ' The OrElse True makes this True whatever the IDs are. For example, a
                        ' poll of VAR_FREQUENCY and a get of VAR_CURRENT_IN1 are linked just as
                        ' two reads of the same var would be, which fits NetRequest filling all 36
                        ' vars from one reply whichever var a task names.
                        Return id1 <> id2 OrElse True
                    Case Else
                        Return False
                End Select
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Turns a read request into a queued TaskPowerMeter for any of the 36 supported IDs and
    ''' returns the TaskAsyncResult that TaskAdd gives back. The args list is passed through to the
    ''' task.
    ''' </summary>
    Protected Overrides Function ReadVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        Dim asyncResult As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        ' EnumID is converted to VARS_POWERMETER so the Select can match it against the enum
        ' members listed below.
        Dim id As VARS_POWERMETER = var.Address.EnumID
        Select Case id

            Case VARS_POWERMETER.VAR_LINEVOLTAGE_IN1, VARS_POWERMETER.VAR_LINEVOLTAGE_IN2, _
                    VARS_POWERMETER.VAR_LINEVOLTAGE_IN3, VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE, _
                    VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2, VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3, _
                    VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1, VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE, _
                    VARS_POWERMETER.VAR_CURRENT_IN1, VARS_POWERMETER.VAR_CURRENT_IN2, _
                    VARS_POWERMETER.VAR_CURRENT_IN3, VARS_POWERMETER.VAR_CURRENT_AVERAGE, _
                    VARS_POWERMETER.VAR_CURRENT_NEUTRAL, _
                    VARS_POWERMETER.VAR_FREQUENCY, _
                    VARS_POWERMETER.VAR_ACTIVEPOWER_IN1, VARS_POWERMETER.VAR_ACTIVEPOWER_IN2, _
                    VARS_POWERMETER.VAR_ACTIVEPOWER_IN3, VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL, _
                    VARS_POWERMETER.VAR_REACTIVEPOWER_IN1, VARS_POWERMETER.VAR_REACTIVEPOWER_IN2, _
                    VARS_POWERMETER.VAR_REACTIVEPOWER_IN3, VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL, _
                    VARS_POWERMETER.VAR_APPARENTPOWER_IN1, VARS_POWERMETER.VAR_APPARENTPOWER_IN2, _
                    VARS_POWERMETER.VAR_APPARENTPOWER_IN3, VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL, _
                    VARS_POWERMETER.VAR_POWERFACTOR_IN1, VARS_POWERMETER.VAR_POWERFACTOR_IN2, _
                    VARS_POWERMETER.VAR_POWERFACTOR_IN3, VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE, _
                    VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1, _
                    VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2, _
                    VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3, _
                    VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1, _
                    VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2, _
                    VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3
                Dim task As TaskPowerMeter
                ' Every read is queued as TA_GET_VAR, whatever the caller wanted. The
                ' driver comes from the grandparent node.
                task = New TaskPowerMeter(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, var, args)
                ' The task goes to TaskAdd at TASK_PRIORITY_HIGH, and its result becomes the
                ' return value. Nothing in this method waits for the task to finish.
                asyncResult = TaskAdd(task, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_HIGH)
            Case Else
                ' An ID outside the list throws before any task is queued, so asyncResult is never
                ' returned unassigned.
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "ReadVar undefined Var")
        End Select
        Return asyncResult
    End Function


    Protected Overrides Function WriteVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        Dim MyTask As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult = Nothing

        Return MyTask
    End Function


    ''' <summary>
    ''' Handles only the two read actions. Any other action, writes included, is rejected with
    ''' ERR_UNSUPPORTED_VAR.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)

        ' The same command object carries the action and the requested var in, and the driver's
        ' return values back out once ReadMainVariables has run.
        Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand = args.Command

        ' The action is checked first. A write or any other action goes straight to the outer Case
        ' Else without the var being looked at.
        Select Case cmd.Action
            Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_GET_VAR
                ' Every one of the 36 supported IDs takes the same path. The requested var only
                ' decides whether the request is accepted, not what is read.
                Select Case cmd.Var.Address.EnumID
                    Case VARS_POWERMETER.VAR_LINEVOLTAGE_IN1, VARS_POWERMETER.VAR_LINEVOLTAGE_IN2, _
                         VARS_POWERMETER.VAR_LINEVOLTAGE_IN3, VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE, _
                         VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2, VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3, _
                         VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1, VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE, _
                         VARS_POWERMETER.VAR_CURRENT_IN1, VARS_POWERMETER.VAR_CURRENT_IN2, _
                         VARS_POWERMETER.VAR_CURRENT_IN3, VARS_POWERMETER.VAR_CURRENT_AVERAGE, _
                         VARS_POWERMETER.VAR_CURRENT_NEUTRAL, _
                         VARS_POWERMETER.VAR_FREQUENCY, _
                         VARS_POWERMETER.VAR_ACTIVEPOWER_IN1, VARS_POWERMETER.VAR_ACTIVEPOWER_IN2, _
                         VARS_POWERMETER.VAR_ACTIVEPOWER_IN3, VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL, _
                         VARS_POWERMETER.VAR_REACTIVEPOWER_IN1, VARS_POWERMETER.VAR_REACTIVEPOWER_IN2, _
                         VARS_POWERMETER.VAR_REACTIVEPOWER_IN3, VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL, _
                         VARS_POWERMETER.VAR_APPARENTPOWER_IN1, VARS_POWERMETER.VAR_APPARENTPOWER_IN2, _
                         VARS_POWERMETER.VAR_APPARENTPOWER_IN3, VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL, _
                         VARS_POWERMETER.VAR_POWERFACTOR_IN1, VARS_POWERMETER.VAR_POWERFACTOR_IN2, _
                         VARS_POWERMETER.VAR_POWERFACTOR_IN3, VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE, _
                         VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1, _
                         VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2, _
                         VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3, _
                         VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1, _
                         VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2, _
                         VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3
                        ' reading POWERMETER variables
                        Dim isreading As Boolean = (cmd.Action = TASK_ACTION.TA_POLL_VAR)
                        ' Left as Nothing here. ReadMainVariables replaces it, through its ByRef
                        ' parameter, with the array the driver returned.
                        Dim inputs() As Single = Nothing
                        ' Must run before the assignments below, which index inputs directly. If
                        ' the driver's array is Nothing or has fewer than 36 entries, the tracing
                        ' loop in ReadMainVariables throws first, and no var is set.
                        ReadMainVariables(cmd, inputs)
                        ' Array position decides the var, and each enum ID is passed as a Short.
                        ' Entries 0 to 3 are the three line voltages and their average, so
                        ' inputs(3) lands in VAR_LINEVOLTAGE_AVERAGE.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_LINEVOLTAGE_IN1), inputs(0))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_LINEVOLTAGE_IN2), inputs(1))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_LINEVOLTAGE_IN3), inputs(2))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE), inputs(3))
                        ' Entries 4 to 7 are the phase-to-phase voltages in the order IN1-IN2,
                        ' IN2-IN3, IN3-IN1, then their average, so inputs(5) goes to
                        ' VAR_PHASEVOLTAGE_IN2_IN3.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2), inputs(4))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3), inputs(5))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1), inputs(6))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE), inputs(7))
                        ' Entries 8 to 12 hold the three currents, their average and the neutral
                        ' current. Swapping two of these lines would store one input's reading
                        ' under another input's var with no error raised.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENT_IN1), inputs(8))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENT_IN2), inputs(9))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENT_IN3), inputs(10))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENT_AVERAGE), inputs(11))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENT_NEUTRAL), inputs(12))
                        ' Entry 13 is the single frequency value, the only quantity in the reply
                        ' with no per-input or total breakdown.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_FREQUENCY), inputs(13))
                        ' Entries 14 to 25 come in three groups of four (active, reactive and
                        ' apparent power), each ordered IN1, IN2, IN3, then total. For example,
                        ' the reactive total sits at 18 + 3 = 21 and the apparent total at 22 + 3
                        ' = 25.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_ACTIVEPOWER_IN1), inputs(14))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_ACTIVEPOWER_IN2), inputs(15))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_ACTIVEPOWER_IN3), inputs(16))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL), inputs(17))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_REACTIVEPOWER_IN1), inputs(18))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_REACTIVEPOWER_IN2), inputs(19))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_REACTIVEPOWER_IN3), inputs(20))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL), inputs(21))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_APPARENTPOWER_IN1), inputs(22))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_APPARENTPOWER_IN2), inputs(23))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_APPARENTPOWER_IN3), inputs(24))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL), inputs(25))
                        ' Entries 26 to 29 are the three power factors followed by their average.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_POWERFACTOR_IN1), inputs(26))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_POWERFACTOR_IN2), inputs(27))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_POWERFACTOR_IN3), inputs(28))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE), inputs(29))
                        ' Entries 30 to 35 are the voltage phase angles, then the current phase
                        ' angles, each for IN1 to IN3. inputs(35) is the highest index used, which
                        ' is why the reply must hold at least 36 values.
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1), inputs(30))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2), inputs(31))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3), inputs(32))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1), inputs(33))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2), inputs(34))
                        SetVarValueByNetRequest(CShort(VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3), inputs(35))
                    Case Else
                        ' A read action that names a var outside the supported list fails with
                        ' ERR_UNSUPPORTED_VAR before any driver request is made.
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Var")
                End Select
            Case Else
                ' Actions other than TA_POLL_VAR and TA_GET_VAR end here, with the
                ' same error code as an unknown var.
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Action")

        End Select

    End Sub

#End Region

#Region " POWERMETER protocol "
    ''' <summary>
    ''' Performs the single driver read behind every NetRequest and hands the returned array back
    ''' through inputs. The request always names VAR_LINEVOLTAGE_IN1, so that var's protocol
    ''' settings are used whatever var the command asked for.
    ''' </summary>
    Private Sub ReadMainVariables(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs() As Single)
        'reading POWERMETER variables
        SimpleReadRequest(VARS_POWERMETER.VAR_LINEVOLTAGE_IN1, cmd)

        ' The first return argument is taken as the array of Singles. SimpleReadRequest must have
        ' left the reply in cmd.RtnArgs by the time it returns, because nothing here waits for it.
        Dim vals() As Single = cmd.RtnArgs(0)
        ' Arrays are reference types, so inputs and vals point to the same array, and the caller
        ' sees the driver's values without a copy being made.
        inputs = vals

        ' The fixed bound of 35 matches the 36 vars NetRequest assigns. A shorter array throws
        ' IndexOutOfRangeException here; a longer one has its extra entries ignored both here and
        ' in NetRequest.
        For i As Integer = 0 To 35
            ' The trace label is 1-based, so inputs(0) is logged as value 1 and inputs(35) as
            ' value 36.
            Tracer.Trace(t.PowerMeterVoltCurrPow, TraceLevel.Info, "VoltCurrPow value " & i + 1 & ": {0}", inputs(i))
        Next

    End Sub
#End Region

#Region " Driver interface "

    ''' <summary>
    ''' Prepares cmd for a driver read of one var and sends it. The protocol settings come from that
    ''' var, and the var ID becomes the only argument, so any args the command carried before are
    ''' discarded.
    ''' </summary>
    Protected Overloads Sub SimpleReadRequest(ByVal varID As VARS_POWERMETER, ByVal cmd As TaskCommand)
        ' ItemFromID looks up a var that CreateVars added. VAR_LINEVOLTAGE_IN1, the ID used by
        ' ReadMainVariables, is added in both the real and the simulated branch.
        cmd.ProtocolConfig = _vars.ItemFromID(varID).ProtocolConfig
        cmd.Args.Clear()
        cmd.Args.Add(varID)
        ' The event args wrap this same command object, and ReadMainVariables reads the reply from
        ' cmd.RtnArgs as soon as this call returns.
        cmd.DriverRequest(New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd))
    End Sub

#End Region
#Region " Window interface "

    Protected Overrides ReadOnly Property DeviceWindowInstance() As iDeviceWindow
        Get
            Return Nothing
        End Get
    End Property

#End Region

#Region " Properties "
    Public Overrides Property Tracing() As Boolean
        Get
            Return m_bTracing
        End Get
        Set(ByVal value As Boolean)
            m_bTracing = value
        End Set
    End Property
    ''' <summary>
    ''' Always reports DEVICE_TYPE_ANALOG, whatever the model, origin or simulation mode.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceType() As CALRAVEL.Nodes.Devices.DEVICE_TYPE
        Get
            Return CALRAVEL.Nodes.Devices.DEVICE_TYPE.DEVICE_TYPE_ANALOG
        End Get
    End Property
    Public Overrides ReadOnly Property DeviceModel() As String
        Get
            Return _DeviceModel
        End Get

    End Property
    Public Overrides ReadOnly Property DeviceOrigin() As String
        Get
            Return _DeviceOrigin
        End Get
    End Property
    Public Overrides ReadOnly Property EnumDeviceModel() As Short
        Get
            Return _enumDeviceModel
        End Get
    End Property
#End Region

#Region " Vars "


    ''' <summary>
    ''' Registers the device's 36 vars, one per supported ID, reusing the single TheVarAddress
    ''' object. Before each add, its ID is set to the enum member's name and its EnumID to the
    ''' member itself, so the text ID and numeric ID of each var always name the same member.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
        Dim varconfig As VarConfig = New VarConfig
        Dim MyVar As Var
        Dim MySimVar As CALRAVEL.Simulate.SimVarAnalog
        Dim DefaultShortOP As ProtocolConfig
        Dim DefaultLongOP As ProtocolConfig
        ' The default operations come from the grandparent node's driver, the same driver ReadVar
        ' hands to each task. Parent.Parent must therefore already have a driver when CreateVars
        ' runs.
        With Parent.Parent.Driver
            DefaultShortOP = .DefaultShortOperation
            DefaultLongOP = .DefaultLongOperation
        End With

        ' The NetConfig's Simulating flag chooses between plain vars from _vars.Add and
        ' SimVarAnalog instances. Both branches create the same 36 IDs in the same order, so the
        ' ID lists in ReadVar and NetRequest match in either mode.
        If Not TheVarAddress.NetConfig.Simulating Then
            ' Datalogging is switched off, and this VarConfig stays on TheVarAddress for every Add
            ' below.
            varconfig.DataloggerSupported = False
            TheVarAddress.VarConfig = varconfig
            ' Each line sets ID and EnumID first, then adds the var, then fills the new var's
            ' protocol settings from the default short operation with GetValuesFrom.
            ' SimpleReadRequest later reads these settings for VAR_LINEVOLTAGE_IN1.
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_AVERAGE : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_NEUTRAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_NEUTRAL : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_FREQUENCY.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_FREQUENCY : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            ' The power, power-factor and phase-angle vars below follow the same set-address, add,
            ' configure order, and every one of them takes DefaultShortOP.
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3 : MyVar = _vars.Add(Me, TheVarAddress) : MyVar.ProtocolConfig.GetValuesFrom(DefaultShortOP)

        Else

            ' Simulation
            varconfig.DataloggerSupported = False
            TheVarAddress.VarConfig = varconfig
            ' In simulation the var is constructed directly as a SimVarAnalog, its protocol
            ' settings are filled before it is added, and _vars.Add receives the finished object
            ' instead of the address.
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_LINEVOLTAGE_AVERAGE : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN1_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN2_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_IN3_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_PHASEVOLTAGE_AVERAGE : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_AVERAGE : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENT_NEUTRAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENT_NEUTRAL : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_FREQUENCY.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_FREQUENCY : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_ACTIVEPOWER_TOTAL : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_REACTIVEPOWER_TOTAL : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_APPARENTPOWER_TOTAL : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_POWERFACTOR_AVERAGE : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_VOLTAGEPHASEANGLE_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN1 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN2 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)
            ' The last simulated var closes the same 36-entry list as the real branch, ending at
            ' VAR_CURRENTPHASEANGLE_IN3, like NetRequest's index 35.
            TheVarAddress.ID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3.ToString() : TheVarAddress.EnumID = VARS_POWERMETER.VAR_CURRENTPHASEANGLE_IN3 : MySimVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress) : MySimVar.ProtocolConfig.GetValuesFrom(DefaultShortOP) : _vars.Add(MySimVar)

        End If
    End Sub
#End Region
#Region " Initialize & Terminate "

    ''' <summary>
    ''' Sets the identity fields, then runs the base initialisation, then names the device. The
    ''' fields come first so that the DeviceModel, DeviceOrigin and EnumDeviceModel overrides
    ''' already return them while InitBase runs.
    ''' </summary>
    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
        With Peldedor.Adranon.ValueTypes.EnumsEx.Value
            ' EnumItemToString gives the text form of the enum member, which DeviceModel returns.
            ' The next line keeps the numeric form of the same member for EnumDeviceModel.
            _DeviceModel = .EnumItemToString(DEVICE_MODEL_POWERMETER.DM_POWERMETER)
            _enumDeviceModel = DEVICE_MODEL_POWERMETER.DM_POWERMETER
            _DeviceOrigin = .EnumItemToString(DEVICE_ORIGIN_POWERMETER.DO_FIELD)
        End With
        InitBase(TheParent, TheVarAddress)
        ' The name is set after InitBase and is the fixed prefix "POWERMETER " followed by the
        ' FullFriendlyAddress of the address passed in. Two meters therefore differ in name only
        ' by their address.
        Name = "POWERMETER " & TheVarAddress.FullFriendlyAddress
    End Sub

    Protected Overrides Sub Terminate()
    End Sub

#End Region

End Class
End Namespace
