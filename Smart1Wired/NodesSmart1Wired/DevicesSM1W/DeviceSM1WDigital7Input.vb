' Drives a seven-input digital module on the Smart1 Wired bus. Init classifies and names the
' device, and CreateVars registers its serial number, firmware and input vars, or simulated ones.
' ReadVar queues read tasks, and NetRequest executes a queued command against the device. Reading
' any input var performs one input-byte request and publishes the byte and all seven bit vars at
' once, which is why ReadTasksAreLinked treats any two input reads as linked. Writes queue no
' task, and var changes and termination need no handling.
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL
Imports CALRAVEL.Exceptions

Imports Peldedor
Imports Peldedor.Adranon
Imports Peldedor.Adranon.Filters
Imports Peldedor.Calcara
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Nivina

Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired

Namespace NodesSmart1Wired.DevicesSM1W

  Public Class DeviceSM1WDigital7Input
    Inherits DeviceSM1W

    ''' <summary>
    ''' Tells the caller whether two pending read tasks can be served by one device request. Two GET
    ''' or POLL tasks are linked when they target the same var, or when both target the input byte
    ''' or any input bit, because NetRequest refreshes all eight of those vars from a single read.
    ''' Any other pairing gives False. If task1 is not a read, the function ends without a Return
    ''' and VB yields the default False.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean
      Select Case task1.Command.Action
        Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
          Select Case task2.Command.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
              Dim VarID1 As VARS_SM1W
              Dim VarID2 As VARS_SM1W

              VarID1 = task1.Command.Var.Address.EnumID
              VarID2 = task2.Command.Var.Address.EnumID
              If VarID1 = VarID2 Then
                Return True
              End If

              ' Example: pending reads of VAR_INPUTBIT_3 and VAR_INPUTBYTE are linked.
              ' VAR_SERIAL_NUMBER paired with VAR_INPUTBIT_1 matches neither test and falls to the
              ' Return False below.
              Select Case VarID1
                Case VARS_SM1W.VAR_INPUTBYTE, VARS_SM1W.VAR_INPUTBIT_1, VARS_SM1W.VAR_INPUTBIT_2, VARS_SM1W.VAR_INPUTBIT_3, _
                     VARS_SM1W.VAR_INPUTBIT_4, VARS_SM1W.VAR_INPUTBIT_5, VARS_SM1W.VAR_INPUTBIT_6, VARS_SM1W.VAR_INPUTBIT_7
                  Select Case VarID2
                    Case VARS_SM1W.VAR_INPUTBYTE, VARS_SM1W.VAR_INPUTBIT_1, VARS_SM1W.VAR_INPUTBIT_2, VARS_SM1W.VAR_INPUTBIT_3, _
                         VARS_SM1W.VAR_INPUTBIT_4, VARS_SM1W.VAR_INPUTBIT_5, VARS_SM1W.VAR_INPUTBIT_6, VARS_SM1W.VAR_INPUTBIT_7
                      Return True
                  End Select
              End Select
          End Select
          Return False
      End Select
    End Function

    ''' <summary>
    ''' Serial number, firmware, input byte and the seven input bits are queued as read requests at
    ''' normal priority. Any other var raises CALRAVELException.
    ''' </summary>
    Protected Overrides Function ReadVar( _
                           ByVal var As CALRAVEL.Nodes.Vars.Var, _
                           ByVal args As System.Collections.ArrayList _
                    ) As Calcara.Threading.Tasks.TaskAsyncResult
      Dim t As TaskSM1W
      Dim varEnum As VARS_SM1W

      ' The EnumID is taken as VARS_SM1W to choose the case. The task gets the parent's driver,
      ' this device, the var and the caller's args, and TaskAdd's async result is returned
      ' unchanged.
      varEnum = var.Address.EnumID
      Select Case varEnum
        Case VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_FIRMWARE_VERSION, VARS_SM1W.VAR_INPUTBYTE, VARS_SM1W.VAR_INPUTBIT_1, _
               VARS_SM1W.VAR_INPUTBIT_2, VARS_SM1W.VAR_INPUTBIT_3, VARS_SM1W.VAR_INPUTBIT_4, _
               VARS_SM1W.VAR_INPUTBIT_5, VARS_SM1W.VAR_INPUTBIT_6, VARS_SM1W.VAR_INPUTBIT_7
          t = New TaskSM1W(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, var, args)
        Case Else
          Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "ReadVar undefined Var")
      End Select

      Return MyBase.TaskAdd(t, TASK_PRIORITY.TASK_PRIORITY_NORMAL)
    End Function

    Protected Overrides Function WriteVar( _
                           ByVal var As CALRAVEL.Nodes.Vars.Var, _
                           ByVal args As System.Collections.ArrayList _
                    ) As Calcara.Threading.Tasks.TaskAsyncResult
      ' No write task is created for any var, and callers receive Nothing instead of an async
      ' result.
      Return Nothing
    End Function

    ''' <summary>
    ''' Var changes need no device action here and are ignored.
    ''' </summary>
    Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
    End Sub

    ''' <summary>
    ''' GET and POLL commands are handled alike, choosing by the var's EnumID between a firmware
    ''' read, a serial number read and an input read. Each result is stored through
    ''' SetVarValueByNetRequest, and a var outside these cases raises CALRAVELException.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Calcara.Threading.Tasks.TaskCommandEventArgs)
      Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand

      cmd = args.Command
      Select Case cmd.Action
        Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR
          ' Each read is logged at Info level with the var's friendly address before the device is
          ' queried.
          Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading var {0}", cmd.Var.Address.FullFriendlyAddress)

          Select Case DirectCast(cmd.Var.Address.EnumID, VARS_SM1W)
            Case VARS_SM1W.VAR_FIRMWARE_VERSION
              Dim FwVer As String = String.Empty

              ' ReadFirmware fills FwVer by reference, and the result is then published to the
              ' requested var.
              ReadFirmware(cmd, FwVer)
              SetVarValueByNetRequest(cmd.Var, FwVer)
            Case VARS_SM1W.VAR_SERIAL_NUMBER
              Dim SerialNumber As String = String.Empty

              ReadSerialNumber(cmd, SerialNumber)
              SetVarValueByNetRequest(cmd.Var, SerialNumber)
            Case VARS_SM1W.VAR_INPUTBYTE, VARS_SM1W.VAR_INPUTBIT_1, VARS_SM1W.VAR_INPUTBIT_2, VARS_SM1W.VAR_INPUTBIT_3, VARS_SM1W.VAR_INPUTBIT_4, VARS_SM1W.VAR_INPUTBIT_5, VARS_SM1W.VAR_INPUTBIT_6, VARS_SM1W.VAR_INPUTBIT_7
              Dim inputByteVal As Byte = 0
              Dim inputsVal As Boolean() = Nothing

              ' One read fills both the raw byte and the per-bit array. All eight input vars are
              ' then published, not just the requested one, so a poll of any single bit keeps the
              ' others current. Bit names are one-based and indexes are zero-based: VAR_INPUTBIT_1
              ' takes inputsVal(0).
              ReadInputsStatus(cmd, inputByteVal, inputsVal)

              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBYTE, inputByteVal)
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_1, inputsVal(0))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_2, inputsVal(1))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_3, inputsVal(2))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_4, inputsVal(3))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_5, inputsVal(4))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_6, inputsVal(5))
              SetVarValueByNetRequest(VARS_SM1W.VAR_INPUTBIT_7, inputsVal(6))

            Case Else
              Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Var")

          End Select

        ' ElapsedTime raises CALRAVELException. Any other action not matched above is ignored
        ' without error.
        Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_DEVICELIST
          ' A device-list request is rejected with the same unsupported-var error code that is
          ' used for unknown vars.
          Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Action")
      End Select
    End Sub

    ''' <summary>
    ''' Sends a single read of VAR_INPUTBYTE through SimpleReadRequest, then decodes the first byte
    ''' of the reply array found in cmd.RtnArgs(0). inputByte receives that raw byte, and inputs
    ''' receives a new Boolean array in which element i is True when bit i is set.
    ''' </summary>
    Private Sub ReadInputsStatus(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputByte As Byte, ByRef inputs() As Boolean)
      SimpleReadRequest(VARS_SM1W.VAR_INPUTBYTE, cmd)

      Dim data(0 To 8) As Boolean
      Dim inputByteValue() As Byte = cmd.RtnArgs(0)

      inputByte = inputByteValue(0)
      For i As Byte = 0 To 7
        ' CByte(2 ^ i) builds the masks 1, 2, 4 up to 128. Example: a byte of 5 (binary 101) gives
        ' data(0)=True, data(1)=False and data(2)=True, so VAR_INPUTBIT_1 and VAR_INPUTBIT_3
        ' become True.
        data(i) = Not ((inputByteValue(0) And CByte(2 ^ i)) = 0)
      Next i
      inputs = data
    End Sub

    ''' <summary>
    ''' This model provides no device window.
    ''' </summary>
    Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Registers the device's vars from one VarAddress, retargeted by setting ID and EnumID before
    ''' each _vars.Add. ID is the enum member's name, so the first input bit gets the ID
    ''' "VAR_INPUTBIT_1". Every var copies its protocol settings from the driver's
    ''' DefaultShortOperation.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
      Dim config As VarConfig
      Dim newVar As CALRAVEL.Nodes.Vars.Var
      Dim longConfig As ProtocolConfig
      Dim secondProtocolConfig As ProtocolConfig
      Dim simAnalog As CALRAVEL.Simulate.SimVarAnalog
      Dim simDigital As CALRAVEL.Simulate.SimVarDigital
      With Parent.Parent.Driver
        secondProtocolConfig = .DefaultShortOperation
        longConfig = .DefaultLongOperation
      End With

      ' For real hardware, _vars.Add builds ordinary vars. In simulation, SimVarAnalog or
      ' SimVarDigital objects are built on the same address and added directly.
      If TheVarAddress.NetConfig.Simulating = False Then
        'Serial Number
        config.DataloggerSupported = False
        ' The VarConfig with DataloggerSupported False is set on the address once and stays there
        ' for every var added afterwards, because the later steps change only ID and EnumID.
        TheVarAddress.VarConfig = config
        TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString()
        TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        'Software Version
        TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        'Inputs
        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBYTE.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBYTE
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_1.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_1
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_2.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_2
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_3.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_3
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_4.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_4
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_5.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_5
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_6.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_6
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_7.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_7
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
      Else
        'Serial Number
        config.DataloggerSupported = False
        ' In simulation, the serial number becomes an analog simulated var, and the input byte and
        ' seven bits become digital ones.
        TheVarAddress.VarConfig = config
        TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString()
        TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
        simAnalog = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
        simAnalog.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simAnalog)

        'Input
        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBYTE.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBYTE
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_1.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_1
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_2.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_2
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_3.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_3
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_4.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_4
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_5.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_5
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_6.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_6
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)

        TheVarAddress.ID = VARS_SM1W.VAR_INPUTBIT_7.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_INPUTBIT_7
        simDigital = New CALRAVEL.Simulate.SimVarDigital(Me, TheVarAddress)
        simDigital.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simDigital)
      End If
    End Sub

    ''' <summary>
    ''' Fills the type, the model name, the numeric model code and the field origin, then calls
    ''' InitBase with the parent and address. Name is set last, for example "Smart1 Wired Digital 7
    ''' Inputs " followed by the address's FullFriendlyAddress.
    ''' </summary>
    Public Overrides Sub Init( _
                         ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, _
                         ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress _
                  )
      Const DIGITAL_7_IN_MODEL As Int16 = 2

      _deviceType = DEVICE_TYPE.DEVICE_TYPE_DIGITAL
      With Peldedor.Adranon.ValueTypes.EnumsEx.Value
        _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_DIGITAL_7_IN)
        _enumDeviceModel = DIGITAL_7_IN_MODEL
        _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
      End With

      MyBase.InitBase(TheParent, TheVarAddress)
      Me.Name = "Smart1 Wired Digital 7 Inputs " & TheVarAddress.FullFriendlyAddress
    End Sub

    ''' <summary>
    ''' There is nothing to release when this device terminates.
    ''' </summary>
    Protected Overrides Sub Terminate()
    End Sub
  End Class

End Namespace
