' Represents a two-relay Smart1 Wired field device and turns variable reads and writes into queued
' driver tasks. ReadVar and WriteVar wrap each request in a TaskSM1W and queue it through the base
' TaskAdd. NetRequest handles a command by its action and its variable's VARS_SM1W id, performs
' the exchange with the device and stores the result with SetVarValueByNetRequest. Both relay
' states arrive in a single reply, so ReadTasksAreLinked treats any two relay reads as linked, and
' NetRequest updates both relay variables whichever relay was asked for. CreateVars builds the
' eight variables, real or simulated, that the other methods look up by id.
Option Explicit On
Option Strict On

Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Vars.Internal
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Simulate
Imports CALRAVEL.Exceptions
Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired
Imports Peldedor.Calcara.Threading.Tasks
Imports System.IO.Ports
Imports Peldedor.Calcara.Threading
Imports Peldedor.Adranon.ValueTypes
Imports Peldedor.Galvalia.NetTrace
Imports CALRAVEL.Nodes
Imports CALRAVEL

Namespace NodesSmart1Wired.DevicesSM1W


Public Class DeviceSM1WRele
    Inherits DeviceSM1W

    '------------------------------------------------------------------------
    '	ReadTasksAreLinked
    '------------------------------------------------------------------------
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean

        ' Two tasks can be linked only when both are GET or POLL actions; every other combination
        ' of actions falls through to False. Example: a POLL of VAR_RELE_2 and a GET of VAR_RELE_1
        ' pass this test and the relay check below, while a SET of VAR_RELE_1 never links with
        ' anything.
        Select Case task1.Command.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                Select Case task2.Command.Action
                    Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                        Dim tAddress1 As VARS_SM1W = CType(task1.Command.Var.Address.EnumID, VARS_SM1W)
                        Dim tAddress2 As VARS_SM1W = CType(task2.Command.Var.Address.EnumID, VARS_SM1W)
                        ' Two reads of the same variable are always linked, whatever the variable
                        ' is.
                        If tAddress1 = tAddress2 Then
                            Return True
                        End If
                        ' Relay 1 and relay 2 link with each other because NetRequest answers a
                        ' read of either one with a single request that fills both relay
                        ' variables.
                        Select Case tAddress1
                            Case VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2
                                Select Case tAddress2
                                    Case VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2
                                        Return True
                                End Select
                        End Select
                End Select
        End Select
        Return False

    End Function

    '------------------------------------------------------------------------
    '	ReadVar
    '------------------------------------------------------------------------
    Protected Overrides Function ReadVar( _
                    ByVal [var] As Var, _
                    ByVal args As System.Collections.ArrayList) As TaskAsyncResult

        Dim tTask As TaskSM1W
        Dim tVarId As VARS_SM1W

        ' The variable's EnumID carries its VARS_SM1W id. Only firmware version, serial number and
        ' the two relay states can be read, so the monostable flag and time variables raise an
        ' internal error here.
        tVarId = CType([var].Address.EnumID, VARS_SM1W)
        Select Case tVarId
            Case VARS_SM1W.VAR_FIRMWARE_VERSION, _
                VARS_SM1W.VAR_SERIAL_NUMBER, _
                VARS_SM1W.VAR_RELE_1, _
                VARS_SM1W.VAR_RELE_2

                ' The task takes the grandparent node's driver, this device, the variable and the
                ' caller's args. TaskAdd queues it at normal priority, and the TaskAsyncResult it
                ' returns goes straight back to the caller.
                tTask = New TaskSM1W(TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, [var], args)
                Return MyBase.TaskAdd(tTask, TASK_PRIORITY.TASK_PRIORITY_NORMAL)

            Case Else
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "ReadVar undefined Var")
        End Select

    End Function

    '------------------------------------------------------------------------
    '	WriteVar
    '------------------------------------------------------------------------
    Protected Overrides Function WriteVar( _
                            ByVal [var] As CALRAVEL.Nodes.Vars.Var, _
                            ByVal args As System.Collections.ArrayList) As TaskAsyncResult

        Dim tVarId As VARS_SM1W
        Dim tTask As TaskSM1W

        ' Only the two relay states are writable. The args forwarded to the task must hold, in
        ' order, the on/off state, the monostable flag and the monostable time, because NetRequest
        ' reads them from the command as Args(0), Args(1) and Args(2).
        tVarId = CType([var].Address.EnumID, VARS_SM1W)
        Select Case tVarId
            Case VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2

                tTask = New TaskSM1W(TASK_ACTION.TA_SET_VAR, _parent.Parent.Driver, Me, [var], args)
                Return MyBase.TaskAdd(tTask, TASK_PRIORITY.TASK_PRIORITY_NORMAL)

            Case Else
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "WriteVar - invalid variable")
        End Select

    End Function

    '------------------------------------------------------------------------
    '	VarIsChanged
    '------------------------------------------------------------------------
    Protected Overrides Sub VarIsChanged( _
                            ByVal [var] As CALRAVEL.Nodes.Vars.Var, _
                            ByVal reason As VAR_CHANGED_REASON)

    End Sub

    '------------------------------------------------------------------------
    '	NetRequest
    '------------------------------------------------------------------------
    Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)

        ' Any action or variable id not handled below raises an internal CALRAVELException.
        Dim tCommand As CALRAVEL.Nodes.Tasks.TaskCommand = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)

        Select Case tCommand.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR

                Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading var {0}", tCommand.Var.Address.FullFriendlyAddress)

                Select Case CType(tCommand.Var.Address.EnumID, VARS_SM1W)
                    Case VARS_SM1W.VAR_FIRMWARE_VERSION
                        Dim tFirmWare As String = String.Empty
                        ReadFirmware(tCommand, tFirmWare)
                        SetVarValueByNetRequest(tCommand.Var, tFirmWare)

                    Case VARS_SM1W.VAR_SERIAL_NUMBER
                        Dim tSerialNumber As String = String.Empty
                        ReadSerialNumber(tCommand, tSerialNumber)
                        SetVarValueByNetRequest(tCommand.Var, tSerialNumber)

                    Case VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2
                        ' Assigning Nothing to a Boolean gives False, so both states start as
                        ' False until ReadReleStatus fills them.
                        Dim tRele1Status As Boolean = Nothing
                        Dim tRele2Status As Boolean = Nothing
                        ReadReleStatus(tCommand, tRele1Status, tRele2Status)
                        ' Both relay variables are updated from the one reply. They are looked up
                        ' by id rather than through tCommand.Var, so a read of either relay also
                        ' refreshes the other.
                        SetVarValueByNetRequest(CShort(VARS_SM1W.VAR_RELE_1), tRele1Status)
                        SetVarValueByNetRequest(CShort(VARS_SM1W.VAR_RELE_2), tRele2Status)

                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "Net Request undefined Var")
                End Select

            Case TASK_ACTION.TA_SET_VAR

                Select Case CType(tCommand.Var.Address.EnumID, VARS_SM1W)
                    Case VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2
                        ' Args(0) is the requested state. Args(1) and Args(2) are evaluated as
                        ' call arguments below, before WriteReleStatus clears and refills
                        ' cmd.Args, so all three values are read while they are still the
                        ' caller's.
                        Dim tStatus As Boolean = CBool(tCommand.Args(0))
                        Dim tReleNum As Byte
                        ' Relay 1 maps to relay number 0 and relay 2 maps to 1. WriteReleStatus
                        ' maps this number back to a variable id and also sends it in the payload.
                        If CType(tCommand.Var.Address.EnumID, VARS_SM1W) = VARS_SM1W.VAR_RELE_1 Then
                            tReleNum = 0
                        Else
                            tReleNum = 1
                        End If

                        WriteReleStatus(tCommand, tReleNum, tStatus, CBool(tCommand.Args(1)), CByte(tCommand.Args(2)))

                        ' The variable takes the requested state once the driver request returns;
                        ' the relay is not read back.
                        SetVarValueByNetRequest(tCommand.Var, tStatus)

                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "Net Request undefined Var")
                End Select

            Case Else

                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "undefined Action")

        End Select


    End Sub

    '------------------------------------------------------------------------
    '	ReadReleStatus
    '------------------------------------------------------------------------
    Private Sub ReadReleStatus(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, _
                                    ByRef rtnRele1Status As Boolean, _
                                    ByRef rtnRele2Status As Boolean)

        ' The read is always issued with VAR_RELE_1, whichever relay was requested. The reply is
        ' expected as a byte array in cmd.RtnArgs(0).
        SimpleReadRequest(VARS_SM1W.VAR_RELE_1, cmd)
        Dim tRtnArray As Byte() = CType(cmd.RtnArgs(0), Byte())
        ' Any non-zero byte means on. Example: a reply of {0, 1} gives relay 1 False and relay 2
        ' True.
        rtnRele1Status = CBool(tRtnArray(0))
        rtnRele2Status = CBool(tRtnArray(1))

    End Sub

    '------------------------------------------------------------------------
    '	WriteReleStatus
    '------------------------------------------------------------------------
    Private Sub WriteReleStatus(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, _
                                    ByVal ReleNum As Byte, _
                                    ByVal status As Boolean, _
                                    ByVal monoStable As Boolean, _
                                    ByVal monoStableTime As Byte)

        Dim tArgs As New TaskCommandEventArgs(cmd)
        ' tArray(3) declares four bytes, indexes 0 to 3.
        Dim tArray(3) As Byte
        Dim tRele As VARS_SM1W

        If ReleNum = 0 Then
            tRele = VARS_SM1W.VAR_RELE_1
        Else
            tRele = VARS_SM1W.VAR_RELE_2
        End If
        ' In VB CInt(True) is -1, so negating it gives 1, and False gives 0. Example: switching
        ' relay 2 on in monostable mode with a time of 5 builds {1, 1, 1, 5}, holding the state,
        ' the monostable flag, the relay number and the time.
        tArray(0) = CByte(-(CInt(status)))
        tArray(1) = CByte(-(CInt(monoStable)))
        tArray(2) = ReleNum
        tArray(3) = monoStableTime

        With cmd
            With .Args
                ' The caller's args are discarded. The command now carries the write command code
                ' for the chosen relay, followed by the four-byte payload.
                .Clear()
                .Add(WriteCommands(tRele))
                .Add(tArray)
            End With
            ' The protocol settings are taken from the relay variable held in _vars, found by its
            ' id.
            .ProtocolConfig = _vars.ItemFromID(CShort(tRele)).ProtocolConfig
            ' DriverRequest hands the rebuilt command to the driver through tArgs, which wraps
            ' cmd.
            .DriverRequest(tArgs)

        End With

    End Sub

    '------------------------------------------------------------------------
    '	DeviceWindowInstance
    '------------------------------------------------------------------------
    Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
        Get
            ' This device has no device window.
            Return Nothing
        End Get
    End Property

    '------------------------------------------------------------------------
    '	CreateVars
    '------------------------------------------------------------------------
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As VarAddress)

        Dim tVarNotSim As Var
        Dim tVarSim As SimVar
        Dim tVarConfig As New VarConfig
        Dim tDriver As Driver
        Dim tProtocolConfigShort As ProtocolConfig
        Dim tProtocolConfigLong As ProtocolConfig

        ' The grandparent node's driver supplies the short-operation protocol defaults that are
        ' copied into every variable below.
        tDriver = Parent.Parent.Driver
        tProtocolConfigShort = tDriver.DefaultShortOperation
        tProtocolConfigLong = tDriver.DefaultLongOperation

        'Start by adding the Variables to the device.

        'According to whether we are simulating the network, add a Simulated variable or a regular
        'one. Also ensure we setup the configuration of the variable according to whether we are
        'simulating or not.
        If Not TheVarAddress.NetConfig.Simulating Then

            ' Datalogging is turned off once on the address and left unchanged for all the
            ' variables added below.
            tVarConfig.DataloggerSupported = False
            TheVarAddress.VarConfig = tVarConfig

            ' The single TheVarAddress object is reused. Before each add, its ID is set to the
            ' enum member's name and its EnumID to the numeric id that ReadVar, WriteVar and
            ' NetRequest switch on.
            TheVarAddress.ID = CType(VARS_SM1W.VAR_SERIAL_NUMBER, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_FIRMWARE_VERSION, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            ' Only the two relay state variables receive read and write support; the monostable
            ' flag and time variables are not given this call.
            CType(tVarNotSim, iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1_MONOSTABLE, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1_MONOSTABLE)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1_MONOSTABLE_TIME, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1_MONOSTABLE_TIME)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            CType(tVarNotSim, iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2_MONOSTABLE, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2_MONOSTABLE)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2_MONOSTABLE_TIME, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2_MONOSTABLE_TIME)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

        Else

            tVarConfig.DataloggerSupported = False
            TheVarAddress.VarConfig = tVarConfig

            TheVarAddress.ID = CType(VARS_SM1W.VAR_SERIAL_NUMBER, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
            ' Simulated variables are constructed directly and then added. Serial number, firmware
            ' version and the two monostable times use SimVarAnalog, while the relay states and
            ' monostable flags use SimVarDigital. The ids and the read/write support match the
            ' real branch.
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_FIRMWARE_VERSION, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1)
            tVarSim = New SimVarDigital(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)
            CType(tVarSim, iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1_MONOSTABLE, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1_MONOSTABLE)
            tVarSim = New SimVarDigital(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_1_MONOSTABLE_TIME, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_1_MONOSTABLE_TIME)
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2)
            tVarSim = New SimVarDigital(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)
            CType(tVarSim, iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2_MONOSTABLE, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2_MONOSTABLE)
            tVarSim = New SimVarDigital(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_RELE_2_MONOSTABLE_TIME, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_RELE_2_MONOSTABLE_TIME)
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

        End If

    End Sub

    '------------------------------------------------------------------------
    '	Init
    '------------------------------------------------------------------------
    Public Overrides Sub Init(ByVal TheParent As Devices, ByVal TheVarAddress As VarAddress)

        ' The device is registered as digital. The relay model is stored both as text and as its
        ' integer value, and the field origin is stored as text.
        _deviceType = DEVICE_TYPE.DEVICE_TYPE_DIGITAL
        With EnumsEx.Value
            _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_RELE)
            _enumDeviceModel = CInt(DEVICE_MODEL_SM1W.DM_RELE)
            _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
        End With
        ' InitBase receives the parent collection and the address. The display name is then built
        ' from the address's full friendly address.
        MyBase.InitBase(TheParent, TheVarAddress)
        Me.Name = "Smart1 Wired Relay " & TheVarAddress.FullFriendlyAddress

    End Sub

    '------------------------------------------------------------------------
    '	Terminate
    '------------------------------------------------------------------------
    Protected Overrides Sub Terminate()

    End Sub

End Class

End Namespace
