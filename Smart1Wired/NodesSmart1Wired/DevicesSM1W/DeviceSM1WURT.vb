' Models one URT device on the SM1W bus. It creates six vars: serial number, firmware version,
' temperature, relative humidity, dew point and heater status. It queues high-priority read tasks
' for them and serves those tasks in NetRequest. The four measurement vars all come from one
' request with a 9-byte reply, and one decode updates all four at once. ReadTasksAreLinked lets
' those reads be joined into a single request. CreateVars builds either real or simulated vars,
' depending on the address's NetConfig.
Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired
Imports CALRAVEL
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Devices
Imports Peldedor.Calcara.Threading
Imports Peldedor.Adranon.ValueTypes
Imports CALRAVEL.Nodes.Drivers
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Galvalia.NetTrace
Imports System.Math

Namespace NodesSmart1Wired.DevicesSM1W
Public Class DeviceSM1WURT
    Inherits DeviceSM1W


    ''' <summary>
    ''' Decides whether two queued tasks can be served by one request. Both tasks must be GET or
    ''' POLL reads, and they must target the same var or two of the four measurement vars; every
    ''' other pair returns False. For example, temperature with dew point gives True, and serial
    ''' number with serial number gives True. Serial number with firmware version gives False, and a
    ''' non-read action on either side also gives False.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean
        Select Case task1.Command.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                Select Case task2.Command.Action
                    Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                        Dim Var1 As VARS_SM1W = task1.Command.Var.Address.EnumID
                        Dim Var2 As VARS_SM1W = task2.Command.Var.Address.EnumID

                        ' Equal ids cover repeated reads of any var, including serial number and
                        ' firmware version, which are not in the measurement group.
                        If Var1 = Var2 Then Return True
                        ' in questo modo facciamo un'unica richiesta
                        Select Case Var1
                            ' The four measurement vars are always read together by ReadOgniCò, so
                            ' any two of them share one request.
                            Case VARS_SM1W.VAR_URT_TEMPERATURE, _
                                 VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, _
                                 VARS_SM1W.VAR_URT_DEWPOINT, _
                                 VARS_SM1W.VAR_URT_HEATHER_STATUS
                                Select Case Var2
                                    Case VARS_SM1W.VAR_URT_TEMPERATURE, _
                                         VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, _
                                         VARS_SM1W.VAR_URT_DEWPOINT, _
                                         VARS_SM1W.VAR_URT_HEATHER_STATUS
                                        Return True
                                End Select
                        End Select
                End Select
        End Select

        Return False
    End Function


    ''' <summary>
    ''' Accepts only the six vars created by CreateVars and queues a GET task for them at high
    ''' priority. It returns TaskAdd's async result, and any other var id throws
    ''' ERR_INVALID_FIELD_VAL.
    ''' </summary>
    Protected Overrides Function ReadVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As TaskAsyncResult
        Dim Id As VARS_SM1W = var.Address.EnumID

        Select Case Id
            Case _
            VARS_SM1W.VAR_FIRMWARE_VERSION, _
            VARS_SM1W.VAR_SERIAL_NUMBER, _
            VARS_SM1W.VAR_URT_TEMPERATURE, _
            VARS_SM1W.VAR_URT_DEWPOINT, _
            VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, _
            VARS_SM1W.VAR_URT_HEATHER_STATUS

                ' The task carries the driver from the parent's parent, this device, the var and
                ' the caller's args; NetRequest later gets its command back.
                Dim t As New TaskSM1W(TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, var, args)

                Return TaskAdd(t, TASK_PRIORITY.TASK_PRIORITY_HIGH)

            Case Else
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "ReadVar undefined Var")
        End Select
    End Function

    ''' <summary>
    ''' Writes queue no task and return Nothing, so callers get no async result to wait on.
    ''' </summary>
    Protected Overrides Function WriteVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As TaskAsyncResult
        Return Nothing
    End Function

    Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As VAR_CHANGED_REASON)
    End Sub


    ''' <summary>
    ''' Runs the command of a dequeued task. Only GET and POLL are handled, and each of the six var
    ''' ids maps to one device read. Any other action or var id throws ERR_INVALID_FIELD_VAL.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
        Dim Cmd As CALRAVEL.Nodes.Tasks.TaskCommand = args.Command

        Select Case Cmd.Action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading var {0}", Cmd.Var.Address.FullFriendlyAddress)

                Dim VarAddress As VarAddress = Cmd.Var.Address
                Dim varEnum As VARS_SM1W = VarAddress.EnumID
                Select Case varEnum
                    Case VARS_SM1W.VAR_FIRMWARE_VERSION
                        Dim Value As String = String.Empty
                        ' ReadFirmware is given the command and Value, and whatever Value holds
                        ' afterwards is stored in the requested var.
                        ReadFirmware(Cmd, Value)
                        SetVarValueByNetRequest(Cmd.Var, Value)

                    Case VARS_SM1W.VAR_SERIAL_NUMBER
                        Dim Value As String = String.Empty
                        ReadSerialNumber(Cmd, Value)
                        SetVarValueByNetRequest(Cmd.Var, Value)

                    Case _
                    VARS_SM1W.VAR_URT_TEMPERATURE, _
                    VARS_SM1W.VAR_URT_DEWPOINT, _
                    VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, _
                    VARS_SM1W.VAR_URT_HEATHER_STATUS
                        Dim temperature, relativeHumidity, dewPoint As Single
                        Dim heatherStatus As Boolean

                        ' Whichever of the four vars was asked for, one read yields all four
                        ' values. All four are stored by enum id rather than through Cmd.Var, so a
                        ' linked task for a sibling var also finds a fresh value.
                        ReadOgniCò(Cmd, temperature, relativeHumidity, dewPoint, heatherStatus)

                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_TEMPERATURE, temperature)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, relativeHumidity)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_DEWPOINT, dewPoint)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_HEATHER_STATUS, heatherStatus)

                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "undefined Var")
                End Select

            Case Else
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "undefined Action")
        End Select
    End Sub

    ''' <summary>
    ''' Sends a single read and decodes the reply in cmd.RtnArgs(0). Bytes 0 to 3 hold temperature,
    ''' bytes 4 to 7 hold relative humidity, and byte 8 holds the heater status. Dew point is not
    ''' read from the device but computed from the two decoded values. The reply needs at least 9
    ''' bytes, or indexing byte 8 throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub ReadOgniCò(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef temperature As Single, ByRef relativeHumidity As Single, ByRef dewPoint As Single, ByRef heatherStatus As Boolean)

        ' The request always uses the temperature id, even when humidity, dew point or heater
        ' status triggered it, since one reply holds all of them.
        SimpleReadRequest(VARS_SM1W.VAR_URT_TEMPERATURE, cmd)

        Dim retBytes() As Byte = cmd.RtnArgs(0) ' contiene 9 bytes di risposta

        ' copy subarrays di 4 byte a partire da 0 e da 4
        Dim subVal1(3) As Byte ' temperatura
        Dim subVal2(3) As Byte ' humidità relativa
        ' Splits the reply into two 4-byte groups in one pass; for example, i = 1 copies
        ' retBytes(1) to subVal1(1) and retBytes(5) to subVal2(1).
        For i As Int32 = 0 To 3
            subVal1(i) = retBytes(i)
            subVal2(i) = retBytes(i + 4)
        Next

        With CommonSM1W.Value
            ' PicFloattoPC turns each 4-byte group into a Single.
            temperature = .PicFloattoPC(subVal1)
            relativeHumidity = .PicFloattoPC(subVal2)
            ' Must run after both conversions, because it uses their results; humidity is passed
            ' first, then temperature. Any nonzero byte 8 means the heater is on.
            dewPoint = .DewPointOf(relativeHumidity, temperature)
        End With
        ' nel byte 8 il valore dello status
        heatherStatus = (retBytes(8) <> 0)
    End Sub




    ''' <summary>
    ''' No device window is supplied for this model.
    ''' </summary>
    Protected Overrides ReadOnly Property DeviceWindowInstance() As iDeviceWindow
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Registers the six vars by reusing one VarAddress and one VarConfig. Before each add, ID and
    ''' EnumID are set to the same enum member, so an id set after an add would label the next var.
    ''' VarConfig is assigned with DataloggerSupported False for the serial and firmware vars, then
    ''' True for the four measurement vars.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As VarAddress)
        Dim v As CALRAVEL.Nodes.Vars.Var

        Dim protSh As ProtocolConfig
        Dim protLo As ProtocolConfig
        Dim varConf As New VarConfig

        ' The driver's default short and long operation configs are the only protocol settings
        ' given to the vars.
        With Parent.Parent.Driver
            protSh = .DefaultShortOperation
            protLo = .DefaultLongOperation
        End With

        ' creiamo l'elenco delle Vars che questo Device usa

        If Not TheVarAddress.NetConfig.Simulating Then

            ' Vars parametriche
            varConf.DataloggerSupported = False ' le parametriche non sono da Datalogger
            TheVarAddress.VarConfig = varConf
            TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
            ' Here _vars.Add builds the var from the address, and the returned var then takes the
            ' short-operation protocol values.
            v = _vars.Add(Me, TheVarAddress)

            v.ProtocolConfig.GetValuesFrom(protSh)


            TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
            v = _vars.Add(Me, TheVarAddress)

            v.ProtocolConfig.GetValuesFrom(protSh)

            ' Vars closed-loop
            varConf.DataloggerSupported = True
            TheVarAddress.VarConfig = varConf

            TheVarAddress.ID = VARS_SM1W.VAR_URT_TEMPERATURE.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_TEMPERATURE
            v = _vars.Add(Me, TheVarAddress)

            ' In the real branch every var, including the measurement ones, uses the
            ' short-operation config.
            v.ProtocolConfig.GetValuesFrom(protSh)


            TheVarAddress.ID = VARS_SM1W.VAR_URT_DEWPOINT.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_DEWPOINT
            v = _vars.Add(Me, TheVarAddress)

            v.ProtocolConfig.GetValuesFrom(protSh)


            TheVarAddress.ID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY
            v = _vars.Add(Me, TheVarAddress)

            v.ProtocolConfig.GetValuesFrom(protSh)


            TheVarAddress.ID = VARS_SM1W.VAR_URT_HEATHER_STATUS.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_HEATHER_STATUS
            v = _vars.Add(Me, TheVarAddress)

            v.ProtocolConfig.GetValuesFrom(protSh)

        Else
            ' SIMULATION

            ' Vars parametriche
            varConf.DataloggerSupported = False ' le parametriche non sono da Datalogger
            TheVarAddress.VarConfig = varConf

            TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
            ' In simulation each var is built as a SimVarAnalog, gets its protocol values, and is
            ' added only after that.
            Dim v2 As New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            v2.ProtocolConfig.GetValuesFrom(protSh)
            _vars.Add(v2)

            TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
            v2 = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            v2.ProtocolConfig.GetValuesFrom(protSh)
            _vars.Add(v2)

            ' Vars closed-loop
            varConf.DataloggerSupported = True
            TheVarAddress.VarConfig = varConf

            TheVarAddress.ID = VARS_SM1W.VAR_URT_TEMPERATURE.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_TEMPERATURE
            v2 = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            ' Simulated measurement vars take the long-operation config, while the simulated
            ' serial and firmware vars keep the short one.
            v2.ProtocolConfig.GetValuesFrom(protLo)
            _vars.Add(v2)

            TheVarAddress.ID = VARS_SM1W.VAR_URT_DEWPOINT.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_DEWPOINT
            v2 = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            v2.ProtocolConfig.GetValuesFrom(protLo)
            _vars.Add(v2)

            TheVarAddress.ID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY
            v2 = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            v2.ProtocolConfig.GetValuesFrom(protLo)
            _vars.Add(v2)

            TheVarAddress.ID = VARS_SM1W.VAR_URT_HEATHER_STATUS.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_HEATHER_STATUS
            v2 = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            v2.ProtocolConfig.GetValuesFrom(protLo)
            _vars.Add(v2)

        End If
    End Sub


    ''' <summary>
    ''' Sets device type, model and origin first, then calls InitBase with the parent and address,
    ''' and sets Name last. For example, Name becomes "Smart1 Wired URT " followed by the address's
    ''' full friendly address.
    ''' </summary>
    Public Overrides Sub Init( _
    ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, _
    ByVal TheVarAddress As VarAddress)

        _deviceType = DEVICE_TYPE.DEVICE_TYPE_ANALOG
        With EnumsEx.Value
            ' The model is kept both as display text and as the enum member DM_URT.
            _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_URT)

            _enumDeviceModel = DEVICE_MODEL_SM1W.DM_URT

            _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
        End With


        MyBase.InitBase(TheParent, TheVarAddress)

        ' ATTENZIONE: inizializzare SOLAMENTE qui i campi NON inizializzati dal control
        ' non toccare nessuno dei campi inizializzati sopra perchè già inizializzati dal control:
        Name = "Smart1 Wired URT " & TheVarAddress.FullFriendlyAddress


    End Sub
    ' **************************************************************************************** 
    ' * serve per liberare le risorse 
    ' **************************************************************************************** 
    Protected Overrides Sub Terminate()

    End Sub


End Class
End Namespace
