' Represents a Smart1 Wired device whose model is not identified, exposing only its firmware
' version, serial number and model as read-only variables. ReadVar queues a TaskSM1W for those
' three ids through the base TaskAdd. NetRequest performs the matching read and stores the
' resulting text with SetVarValueByNetRequest. Writing is not supported: WriteVar queues nothing,
' and NetRequest rejects every action other than GET or POLL. CreateVars builds the three
' variables, real or simulated, that these methods look up by their VARS_SM1W id.
Option Explicit On
Option Strict On

Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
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


Public Class DeviceSM1WUnknown
    Inherits DeviceSM1W


    '------------------------------------------------------------------------
    '	ReadTasksAreLinked
    '------------------------------------------------------------------------
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean

        ' Unlike the relay device, two reads are linked only when both are GET or POLL actions on
        ' the very same variable id. Reads of different variables always stay as separate tasks.
        Select Case task1.Command.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                Select Case task2.Command.Action
                    Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                        Dim tAddress1 As VARS_SM1W = CType(task1.Command.Var.Address.EnumID, VARS_SM1W)
                        Dim tAddress2 As VARS_SM1W = CType(task2.Command.Var.Address.EnumID, VARS_SM1W)
                        If tAddress1 = tAddress2 Then
                            Return True
                        End If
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

        ' Only firmware version, serial number and model are readable; any other id raises an
        ' internal CALRAVELException.
        tVarId = CType([var].Address.EnumID, VARS_SM1W)
        Select Case tVarId
            Case VARS_SM1W.VAR_FIRMWARE_VERSION, _
                 VARS_SM1W.VAR_SERIAL_NUMBER, _
                 VARS_SM1W.VAR_MODEL

                ' The task takes the grandparent node's driver, this device, the variable and the
                ' caller's args. It is queued at normal priority, and its TaskAsyncResult is
                ' returned to the caller.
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

        ' No task is created for a write, so the caller receives Nothing instead of a
        ' TaskAsyncResult.
        Return Nothing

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

        ' Commands are dispatched first by action, then by variable id. A SET, or any other action
        ' that is not a read, falls through to the error at the end.
        Dim tCommand As CALRAVEL.Nodes.Tasks.TaskCommand = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)

        Select Case tCommand.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR

                Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading var {0}", tCommand.Var.Address.FullFriendlyAddress)

                Select Case CType(tCommand.Var.Address.EnumID, VARS_SM1W)
                    Case VARS_SM1W.VAR_FIRMWARE_VERSION
                        ' Each reading starts from String.Empty and is passed to its reader to be
                        ' filled before being stored on the variable.
                        Dim tFirmWare As String = String.Empty
                        ReadFirmware(tCommand, tFirmWare)
                        SetVarValueByNetRequest(tCommand.Var, tFirmWare)

                    Case VARS_SM1W.VAR_SERIAL_NUMBER
                        Dim tSerialNumber As String = String.Empty
                        ReadSerialNumber(tCommand, tSerialNumber)
                        SetVarValueByNetRequest(tCommand.Var, tSerialNumber)

                    ' The model is read and stored in the same way as the firmware version and
                    ' serial number. It is the only variable this device has beyond those two.
                    Case VARS_SM1W.VAR_MODEL
                        Dim tModel As String = String.Empty
                        ReadModel(tCommand, tModel)
                        SetVarValueByNetRequest(tCommand.Var, tModel)

                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "undefined Var")
                End Select

            Case Else

                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, "undefined Action")

        End Select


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
        ' copied into all three variables.
        tDriver = Parent.Parent.Driver
        tProtocolConfigShort = tDriver.DefaultShortOperation
        tProtocolConfigLong = tDriver.DefaultLongOperation

        'Start by adding the Variables to the device.

        'According to whether we are simulating the network, add a Simulated variable or a regular
        'one. Also ensure we setup the configuration of the variable according to whether we are
        'simulating or not.
        If Not TheVarAddress.NetConfig.Simulating Then

            ' Datalogging is turned off. The same TheVarAddress is reused, with its ID set to the
            ' enum name and its EnumID to the numeric id before each add. None of the three
            ' variables is given write support, which matches WriteVar queuing nothing.
            tVarConfig.DataloggerSupported = False
            TheVarAddress.VarConfig = tVarConfig

            TheVarAddress.ID = CType(VARS_SM1W.VAR_SERIAL_NUMBER, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_FIRMWARE_VERSION, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_MODEL, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_MODEL)
            tVarNotSim = _vars.Add(Me, TheVarAddress)
            tVarNotSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)

        Else

            tVarConfig.DataloggerSupported = False
            TheVarAddress.VarConfig = tVarConfig

            TheVarAddress.ID = CType(VARS_SM1W.VAR_SERIAL_NUMBER, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
            ' In simulation all three text values use SimVarAnalog. Each one is constructed and
            ' configured before being added to _vars.
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_FIRMWARE_VERSION, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

            TheVarAddress.ID = CType(VARS_SM1W.VAR_MODEL, System.Enum).ToString
            TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_MODEL)
            tVarSim = New SimVarAnalog(Me, TheVarAddress)
            tVarSim.ProtocolConfig.GetValuesFrom(tProtocolConfigShort)
            _vars.Add(tVarSim)

        End If

    End Sub

    '------------------------------------------------------------------------
    '	Init
    '------------------------------------------------------------------------
    Public Overrides Sub Init(ByVal TheParent As Devices, ByVal TheVarAddress As VarAddress)

        ' The device is registered with the unknown device type and model and the field origin.
        ' The display name is set after InitBase from the address's full friendly address.
        _deviceType = DEVICE_TYPE.DEVICE_TYPE_UNKNOWN
        With EnumsEx.Value
            _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_UNKNOWN)
            _enumDeviceModel = CInt(DEVICE_MODEL_SM1W.DM_UNKNOWN)
            _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
        End With
        MyBase.InitBase(TheParent, TheVarAddress)
        Me.Name = "Smart1 Wired Unknown device " & TheVarAddress.FullFriendlyAddress

    End Sub

    '------------------------------------------------------------------------
    '	Terminate
    '------------------------------------------------------------------------
    Protected Overrides Sub Terminate()

    End Sub

End Class

End Namespace
