' Drives an analog probe on the Smart1 Wired bus that reports a serial number, a firmware version
' and a temperature. Init classifies and names the device, and CreateVars registers the three
' vars, using simulated ones when the net is simulating. ReadVar queues serial number and firmware
' reads, and NetRequest performs GET and POLL commands for all three vars. Temperature replies are
' four bytes converted by CommonSM1W.Value.PicFloattoPC, and readings above 84 are replaced by the
' var's current value.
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

  Public Class DeviceSM1WProbe
    Inherits DeviceSM1W

    ''' <summary>
    ''' Two GET or POLL tasks are linked only when they target the same var. Unlike on the digital
    ''' input device, no group of vars shares one request. If task1 is not a read, the function ends
    ''' without a Return and yields False.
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
          End Select
          Return False
      End Select
    End Function

    ''' <summary>
    ''' Only serial number and firmware reads are queued, at normal priority. Any other var raises
    ''' CALRAVELException before a task is created.
    ''' </summary>
    Protected Overrides Function ReadVar( _
                              ByVal var As CALRAVEL.Nodes.Vars.Var, _
                              ByVal args As System.Collections.ArrayList _
                       ) As Calcara.Threading.Tasks.TaskAsyncResult
      Dim t As TaskSM1W

      ' VAR_TEMPERATURE falls to Case Else here, so it is not queued through ReadVar.
      Select Case DirectCast(var.Address.EnumID, VARS_SM1W)
        Case VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_FIRMWARE_VERSION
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
      ' No write task is created, and callers receive Nothing.
      Return Nothing
    End Function

    ''' <summary>
    ''' Var changes are ignored.
    ''' </summary>
    Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
    End Sub

    ''' <summary>
    ''' This NetRequest logs nothing. It rejects every action other than GET and POLL with
    ''' CALRAVELException, rather than ignoring it.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Calcara.Threading.Tasks.TaskCommandEventArgs)
      Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand

      cmd = args.Command
      Select Case cmd.Action
        Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR
          Select Case DirectCast(cmd.Var.Address.EnumID, VARS_SM1W)
            Case VARS_SM1W.VAR_FIRMWARE_VERSION
              Dim FwVer As String = String.Empty

              ReadFirmware(cmd, FwVer)
              SetVarValueByNetRequest(cmd.Var, FwVer)
            Case VARS_SM1W.VAR_SERIAL_NUMBER
              Dim SerialNumber As String = String.Empty

              ReadSerialNumber(cmd, SerialNumber)
              SetVarValueByNetRequest(cmd.Var, SerialNumber)
            Case VARS_SM1W.VAR_TEMPERATURE
              Dim Temperature As Single

              ReadTemperature(cmd, Temperature)
              ' A reading above 84 is not published; the var's current value is written back
              ' instead. For example, a reply decoding to 90.5 leaves a previous 21.3 in place.
              If Temperature > 84 Then
                Temperature = CSng(cmd.Var.Value)
              End If
              SetVarValueByNetRequest(cmd.Var, Temperature)

            Case Else
              Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Var")

          End Select

        Case Else
          Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Action")
      End Select
    End Sub

    ''' <summary>
    ''' Requests VAR_TEMPERATURE with SimpleReadRequest and copies the first four bytes of the reply
    ''' array in cmd.RtnArgs(0). It converts them to a Single with PicFloattoPC and returns that
    ''' value through Temp.
    ''' </summary>
    Private Sub ReadTemperature(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef Temp As Single)
      SimpleReadRequest(VARS_SM1W.VAR_TEMPERATURE, cmd)
      Dim Data2() As Byte = cmd.RtnArgs(0)
      Dim data(3) As Byte

      For i As Int16 = 0 To 3
        data(i) = Data2(i)
      Next
      Temp = CommonSM1W.Value.PicFloattoPC(data)
    End Sub

    Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Follows the same pattern as the digital device: one address is retargeted for each var, and
    ''' each var takes the DefaultShortOperation settings. Real hardware gets plain vars, and
    ''' simulation gets SimVarAnalog objects for all three.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
      Dim config As VarConfig
      Dim newVar As CALRAVEL.Nodes.Vars.Var
      Dim longConfig As ProtocolConfig
      Dim secondProtocolConfig As ProtocolConfig
      Dim simAnalog As CALRAVEL.Simulate.SimVarAnalog
      With Parent.Parent.Driver
        secondProtocolConfig = .DefaultShortOperation
        longConfig = .DefaultLongOperation
      End With

      If TheVarAddress.NetConfig.Simulating = False Then
        'Serial Number
        config.DataloggerSupported = False
        ' DataloggerSupported False is set once and carries over to the later vars, because only
        ' ID and EnumID change afterwards.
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

        TheVarAddress.ID = VARS_SM1W.VAR_TEMPERATURE.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_TEMPERATURE
        newVar = _vars.Add(Me, TheVarAddress)
        newVar.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
      Else
        'Serial Number
        config.DataloggerSupported = False
        TheVarAddress.VarConfig = config
        TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString()
        TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
        simAnalog = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
        simAnalog.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simAnalog)

        'Software Version
        TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
        simAnalog = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
        simAnalog.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simAnalog)

        TheVarAddress.ID = VARS_SM1W.VAR_TEMPERATURE.ToString
        TheVarAddress.EnumID = VARS_SM1W.VAR_TEMPERATURE
        simAnalog = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
        simAnalog.ProtocolConfig.GetValuesFrom(secondProtocolConfig)
        _vars.Add(simAnalog)
      End If
    End Sub

    ''' <summary>
    ''' Sets the analog type, the probe model name, numeric model code 1 and the field origin, then
    ''' calls InitBase. The name then becomes "Smart1 Wired Analog Probe " plus the address's
    ''' FullFriendlyAddress.
    ''' </summary>
    Public Overrides Sub Init( _
                         ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, _
                         ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress _
                  )
      Const PROBE_ANALOG_MODEL As Int16 = 1

      _deviceType = DEVICE_TYPE.DEVICE_TYPE_ANALOG
      With Peldedor.Adranon.ValueTypes.EnumsEx.Value
        _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_ANALOG_PROBE)
        _enumDeviceModel = PROBE_ANALOG_MODEL
        _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
      End With

      MyBase.InitBase(TheParent, TheVarAddress)
      Me.Name = "Smart1 Wired Analog Probe " & TheVarAddress.FullFriendlyAddress
    End Sub

    ''' <summary>
    ''' There is nothing to release when the probe terminates.
    ''' </summary>
    Protected Overrides Sub Terminate()
    End Sub

  End Class

End Namespace
