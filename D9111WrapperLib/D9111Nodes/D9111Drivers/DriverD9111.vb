' Drives a D9111 unit over a serial port for the node's task system. Init builds and configures
' the port and the default timeouts, and Connect and Disconnect open and close it. NetRequest runs
' one command at a time. It waits for the gap timer and loads the device's previously stored alarm
' and output bytes from the settings store. It then calls cD9111 to read alarms, set an output or
' reset, and retries until success, the retry limit or cancellation. Get and poll commands receive
' a 24-byte array, and the gap timer is restarted afterwards.
Imports System
Imports System.Threading
Imports System.IO.Ports
Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Synchronization
Imports Peldedor.Calcara.Threading.Timers
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.NetTrace

Namespace D9111Nodes.D9111Drivers

    Public Class DriverD9111
        Inherits Drivers.Driver

        ''' <summary>
        ''' Created in Init and opened and closed by Connect and Disconnect; NetRequest hands it to
        ''' the cD9111 calls for all traffic.
        ''' </summary>
        Private _serial As SerialPort
        ''' <summary>
        ''' Enforces the gap between requests: NetRequest spins until it reports Timeout, and
        ''' restarts it with BetweenRequestsMsecs after a successful command.
        ''' </summary>
        Private _tmrBetweenRequests As New TimerTimeout
        Private _connected As Boolean = False
        ''' <summary>
        ''' Set once Connect copies the port name from the configuration; Disconnect clears it, so
        ''' the next Connect reloads the name.
        ''' </summary>
        Private _portInitialized As Boolean = False
        ''' <summary>
        ''' Multiplier on the var's Interval for alarm expiry: with no fresh message for more than 5
        ''' × Interval seconds, stored alarm bytes are zeroed. For example, Interval 60 gives 300
        ''' seconds.
        ''' </summary>
        Private mAlarmExpiredTimes As Integer = 5

        Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
            Dim oMyCommand As CALRAVEL.Nodes.Tasks.TaskCommand = Nothing
            Dim lErrCount As Integer = 0
            Dim oMyD9111 As cD9111
            Dim arrOutPar As Byte()
            Dim oMyTimeouts As ProtocolConfigTimeouts
            Dim outpSet As Boolean
            Dim outpNum As Integer
            Dim oMyDevice As VARS_D9111
            ' In simulation no serial traffic happens and RtnArgs is left untouched.
            If _config.Simulating Then
                ' Nothing to do...
            Else
                oMyCommand = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)
                oMyTimeouts = oMyCommand.Var.ProtocolConfig.Timeouts
                outpSet = False
                outpNum = 0
                ' Args(0) selects the variable; the optional Args(1) is the output state and
                ' Args(2) the output index, defaulting to False and 0.
                If oMyCommand.Args.Count > 1 Then
                    outpSet = CType(oMyCommand.Args(1), Boolean)
                End If
                If oMyCommand.Args.Count > 2 Then
                    outpNum = CInt(oMyCommand.Args(2))
                End If
                While _tmrBetweenRequests.Timeout = False
                    Thread.Sleep(1)
                End While
                ' Alarm layout is bytes 0-7 analog high, 8-15 analog low and 16-23 digital; the
                ' output case fills only 0-7.
                ReDim arrOutPar(0 To 23)
                oMyD9111 = New cD9111
                Dim lastAnalogUpdate As DateTime = Now
                Dim lastDigitalUpdate As DateTime = Now
                Dim lastAnalogExpired As Boolean = False
                Dim lastDigitalExpired As Boolean = False
                ' The settings key prefix is the device address with every '+' turned into 'N',
                ' for example "+39..." becomes "N39...".
                Dim devName As String = oMyCommand.Var.Address.DeviceAddress.Replace("+", "N")
                ' Settings live on the var's great-grandparent node. Missing keys default to the
                ' current time and False, so expiry is measured only from a stored timestamp.
                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/LastTimeAnalog", Now, lastAnalogUpdate)
                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/LastTimeDigital", Now, lastDigitalUpdate)
                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/mLastTimeAnalogExpired", False, lastAnalogExpired)
                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/mLastTimeDigitalExpired", False, lastDigitalExpired)
                ' The raw address, not the key prefix, is what cD9111 dials.
                oMyD9111.TelephoneNumber = oMyCommand.Var.Address.DeviceAddress
                _serial.ReadTimeout = oMyTimeouts.ReadTimeoutMsecs
                ' Waits again for the gap timer.
                While _tmrBetweenRequests.Timeout = False
                    Thread.Sleep(1)
                End While

                oMyDevice = DirectCast(oMyCommand.Args(0), VARS_D9111)
                ' Each pass reloads stored bytes and repeats the whole operation; the loop ends
                ' only on ERR_SUCCESS or by an exception.
                Do
                    Select Case oMyDevice
                        Case VARS_D9111.VAR_ANALOGINPUT_H_1
                            Dim valH As Integer = 0
                            For i As Integer = 0 To 7
                                ' Stored bytes are loaded into cD9111 before ReadAlarms and copied
                                ' out after it, so bytes the call leaves alone keep their stored
                                ' values. CByte throws if a stored value is outside 0-255.
                                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/VAR_ANALOGINPUT_H_" & (i + 1), 0, valH)
                                oMyD9111.AnalogHighAlarmsByte(i) = CByte(valH)
                                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/VAR_ANALOGINPUT_L_" & (i + 1), 0, valH)
                                oMyD9111.AnalogLowAlarmsByte(i) = CByte(valH)
                                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/VAR_DIGITALINPUT_" & (i + 1), 0, valH)
                                oMyD9111.DigitalAlarmsByte(i) = CByte(valH)
                            Next
                            ' Cleared on each pass so a failed read returns no leftover data from
                            ' an earlier pass.
                            For i As Integer = 0 To 23
                                arrOutPar(i) = 0
                            Next
                            If oMyD9111.ReadAlarms(_serial) Then
                                _errNumber = CALRAVEL_ERR.ERR_SUCCESS
                                _errDescr = ""
                                For i As Integer = 0 To 7
                                    arrOutPar(i) = oMyD9111.AnalogHighAlarmsByte(i)
                                    arrOutPar(i + 8) = oMyD9111.AnalogLowAlarmsByte(i)
                                    arrOutPar(i + 16) = oMyD9111.DigitalAlarmsByte(i)
                                Next
                                ' A fresh analog message refreshes the timestamp, clears the
                                ' expired flag and persists the sixteen analog bytes as Short.
                                If oMyD9111.MsgAnalog Then
                                    oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/LastTimeAnalog", Now)
                                    oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/mLastTimeAnalogExpired", False)
                                    For i As Integer = 0 To 7
                                        oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_ANALOGINPUT_H_" & (i + 1), CShort(oMyD9111.AnalogHighAlarmsByte(i)))
                                        oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_ANALOGINPUT_L_" & (i + 1), CShort(oMyD9111.AnalogLowAlarmsByte(i)))
                                    Next
                                Else
                                    ' The expired flag makes zeroing happen once; later calls skip
                                    ' it until a fresh message clears the flag.
                                    If Not lastAnalogExpired Then
                                        ' Example: with Interval 30, a last update 151 seconds ago
                                        ' exceeds 5 × 30 = 150 seconds and triggers zeroing.
                                        If Now > lastAnalogUpdate.AddSeconds(mAlarmExpiredTimes * oMyCommand.Var.Interval) Then
                                            ' Timeout expired
                                            For i As Integer = 0 To 7
                                                arrOutPar(i) = 0
                                                arrOutPar(i + 8) = 0
                                                oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_ANALOGINPUT_H_" & (i + 1), CShort(0))
                                                oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_ANALOGINPUT_L_" & (i + 1), CShort(0))
                                            Next
                                            oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/mLastTimeAnalogExpired", True)
                                        End If
                                    End If
                                End If

                                ' The digital bytes follow the same refresh and expiry rules as
                                ' the analog ones, independently.
                                If oMyD9111.MsgDigital Then
                                    oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/LastTimeDigital", Now)
                                    oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/mLastTimeDigitalExpired", False)
                                    For i As Integer = 0 To 7
                                        oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_DIGITALINPUT_" & (i + 1), CShort(oMyD9111.DigitalAlarmsByte(i)))
                                    Next
                                Else
                                    If Not lastDigitalExpired Then
                                        If Now > lastDigitalUpdate.AddSeconds(mAlarmExpiredTimes * oMyCommand.Var.Interval) Then
                                            ' Timeout expired
                                            For i As Integer = 0 To 7
                                                arrOutPar(i + 16) = 0
                                                oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_DIGITALINPUT_" & (i + 1), CInt(0))
                                            Next
                                            oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/mLastTimeDigitalExpired", True)
                                        End If
                                    End If
                                End If
                            Else
                                ' A failure leaves the error set so the loop below counts a retry.
                                _errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                                _errDescr = oMyD9111.MyEx.Message
                            End If
                        ' The output state comes from the settings store, not from the device, and
                        ' is loaded before either action.
                        Case VARS_D9111.VAR_DIGITALOUTPUT_1
                            Dim valL As Integer = 0
                            For i As Integer = 0 To 7
                                oMyCommand.Var.Parent.Parent.Parent.Settings.GetSetting(devName & "/VAR_DIGITALOUTPUT_" & (i + 1), 0, valL)
                                oMyD9111.DigitalOutputByte(i) = CByte(valL)
                            Next
                            Select Case oMyCommand.Action
                                ' Get and poll answer from the stored bytes only, with no serial
                                ' traffic.
                                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                                    Dim j As Integer
                                    _errNumber = CALRAVEL_ERR.ERR_SUCCESS
                                    _errDescr = ""
                                    For j = 0 To 7
                                        arrOutPar(j) = oMyD9111.DigitalOutputByte(j)
                                    Next
                                Case TASK_ACTION.TA_SET_VAR Or CType(TASK_ACTION.TA_GET_VAR, Byte)
                                    ' Only the one output at outpNum changes; on success all eight
                                    ' output bytes are persisted so later gets reflect the write.
                                    oMyD9111.DigitalOutput(outpNum) = outpSet
                                    If oMyD9111.SetDigitalOutput(_serial) Then
                                        _errNumber = CALRAVEL_ERR.ERR_SUCCESS
                                        _errDescr = ""
                                        For i As Integer = 0 To 7
                                            oMyCommand.Var.Parent.Parent.Parent.Settings.PutSetting(devName & "/VAR_DIGITALOUTPUT_" & (i + 1), CShort(oMyD9111.DigitalOutputByte(i)))
                                        Next
                                    Else
                                        _errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                                        _errDescr = oMyD9111.MyEx.Message
                                    End If
                            End Select
                        Case VARS_D9111.VAR_RESET
                            ' A reset has no return data, only success or failure.
                            If oMyD9111.SendReset(_serial) Then
                                _errNumber = CALRAVEL_ERR.ERR_SUCCESS
                                _errDescr = ""
                            Else
                                _errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                                _errDescr = oMyD9111.MyEx.Message
                            End If
                    End Select

                    ' With Retry 3 there are up to four attempts: the counter reaches 4 on the
                    ' fourth failure and exceeds 3. There is no delay between attempts, and
                    ' cancellation is checked only after a failed attempt.
                    If _errNumber = CALRAVEL_ERR.ERR_SUCCESS Then Exit Do
                    lErrCount = lErrCount + 1
                    If lErrCount > oMyTimeouts.Retry Then
                        _errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
                    End If
                    If oMyCommand.Cancel.WaitOne(0, False) Then
                        _errNumber = CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED
                        _errDescr = CALRAVELException.ErrCodeMessage(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
                    End If
                Loop
                ' Set and reset commands return an empty RtnArgs; only get and poll receive the
                ' array.
                oMyCommand.RtnArgs.Clear()

                ' Handles return value
                Select Case oMyCommand.Action
                    Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                        oMyCommand.RtnArgs.Add(arrOutPar)
                End Select

                ' Reached only when the loop ends in success; a thrown error leaves the timer as
                ' it was.
                _tmrBetweenRequests.Start(oMyTimeouts.BetweenRequestsMsecs)
            End If

        End Sub

        ''' <summary>
        ''' Closes any open port first so a reconnect reopens it. The port name is refreshed only
        ''' after a Disconnect. On failure it records the error, resets state through Disconnect and
        ''' returns False.
        ''' </summary>
        Public Overrides Function Connect() As Boolean
            Try
                If _serial.IsOpen Then _serial.Close()
                If Not _portInitialized Then
                    _serial.PortName = _config.Port.Address
                    _portInitialized = True
                End If
                _serial.Open()
                _connected = True
                _netWorking = False
                NetTrace.Tracer.Trace(t.D9111Driver, TraceLevel.Info, "Driver Connected")
                Return True
            Catch ex As Exception
                NetTrace.Tracer.Trace(t.D9111Driver, TraceLevel.Error, ex.Message)
                _errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
                _errDescr = ex.Message
                Disconnect()
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The Finally block clears all three flags even when Close throws, and the Close error is
        ''' kept in _errNumber and _errDescr.
        ''' </summary>
        Public Overrides Sub Disconnect()
            Try
                If _serial.IsOpen Then _serial.Close()
                NetTrace.Tracer.Trace(t.D9111Driver, TraceLevel.Info, "Disconnected")
            Catch ex As Exception
                _errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
                _errDescr = ex.Message
            Finally
                _portInitialized = False
                _netWorking = False
                _connected = False
            End Try
        End Sub

        ''' <summary>
        ''' Defaults to 38400 baud, 8 data bits, no parity and one stop bit, then applies optional
        ''' "baud;databits;parity;stopbits" settings such as "9600;7;E;1". Fields applied before a
        ''' failing one keep their new values; unknown parity or stop codes leave the current value.
        ''' </summary>
        Public Overrides Sub Init(ByVal TheParent As Node, ByVal TheNetConfig As NetConfig)
            MyBase.InitBase(TheParent, TheNetConfig)
            _serial = New SerialPort
            _serial.PortName = TheNetConfig.Port.Address
            _serial.BaudRate = 38400
            _serial.Parity = Parity.None
            _serial.DataBits = 8
            _serial.StopBits = StopBits.One
            _serial.Handshake = Handshake.None
            If Not TheNetConfig.Port.Settings Is Nothing Then
                If Not TheNetConfig.Port.Settings = "" Then
                    Try
                        Dim arrSerConfig() As String = TheNetConfig.Port.Settings.Split(";".ToCharArray)
                        _serial.BaudRate = CInt(arrSerConfig(0))
                        _serial.DataBits = CInt(arrSerConfig(1))
                        Select Case arrSerConfig(2)
                            Case "E" : _serial.Parity = Parity.Even
                            Case "O" : _serial.Parity = Parity.Odd
                            Case "N" : _serial.Parity = Parity.None
                            Case "M" : _serial.Parity = Parity.Mark
                            Case "S" : _serial.Parity = Parity.Space
                        End Select
                        Select Case arrSerConfig(3)
                            Case "0" : _serial.StopBits = StopBits.None
                            Case "1" : _serial.StopBits = StopBits.One
                            Case "1,5", "1.5" : _serial.StopBits = StopBits.OnePointFive
                            Case "2" : _serial.StopBits = StopBits.Two
                        End Select
                    Catch ex As Exception
                        ' Nothing to do, use defaults values
                    End Try
                End If
            End If
            ' Default timeouts
            _serial.ReadTimeout = 10000
            ' Short operations get a 10 s read timeout, 3 retries and a 1000 ms request gap; long
            ' ones use the same values but 10 retries.
            With _defaultShortOperation.Timeouts
                .ReadTimeoutMsecs = 10000
                .Retry = 3
                .WriteCompleteMsecs = 0
                .BetweenRequestsMsecs = 1000
            End With
            With _defaultLongOperation.Timeouts
                .ReadTimeoutMsecs = 10000
                .Retry = 10
                .WriteCompleteMsecs = 0
                .BetweenRequestsMsecs = 1000
            End With
            ' Started once so the first NetRequest's wait on Timeout can end.
            _tmrBetweenRequests.Start(1)
        End Sub

        Protected Overrides Sub Terminate()
            ' Termination only closes the port and clears the connection flags.
            Disconnect()
        End Sub

    End Class

End Namespace
