' Implements the device for a temperature sensor with an on-board EEPROM datalogger, built on
' DeviceSM1W. ReadVar and WriteVar queue TaskSM1W tasks for supported vars. When a task runs,
' NetRequest dispatches on its action to helpers that exchange byte arrays with the driver through
' the command's Args and RtnArgs. The results are then stored with SetVarValueByNetRequest.
' Datalogger downloads go through ReadDataloggerTemp, which resumes from an EEPROM position and
' logging start date kept on the temperature var's iVarToDriver, hands decoded samples over in
' DLBlock batches, and may reprogram the device afterwards. CreateVars must have filled _vars
' first, because every method here looks vars up by ID there, including the datalogger settings on
' the temperature var.
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Adranon.ValueTypes
Imports Calcara = Peldedor.Calcara
Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Vars.Internal
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Events
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Simulate
Imports StruttureDati.Datalogger
Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired

Namespace NodesSmart1Wired.DevicesSM1W
    ''' <summary>
    ''' The class declares no instance fields of its own; its state lives in the base's _vars and in
    ''' the driver-side fields of the temperature var.
    ''' </summary>
    Public Class DeviceSM1WPT100DL
        Inherits DeviceSM1W

        ''' <summary>
        ''' Default cap on how far one EEPROM read may advance the download position; CreateVars
        ''' assigns it to SamplesToDownloadByNetRequest, and ReadDataloggerTemp clips every chunk to
        ''' it.
        ''' </summary>
        Const _DEF_DataloggerSamplesToDownloadByNetRequest As Integer = 240


        ''' <summary>
        ''' Reports whether two read tasks can be served together. Both must be TA_GET_VAR or
        ''' TA_POLL_VAR. They are linked when they target the same var, or when both target
        ''' VAR_DL_ROLLOVERCOUNT or VAR_DL_EEPROM_LASTADDR, because NetRequest refreshes that pair
        ''' from a single device read. Any other combination, including any write, returns False.
        ''' </summary>
        Protected Overrides Function ReadTasksAreLinked(ByVal task1 As Task, ByVal task2 As Task) As Boolean

            Select Case task1.Command.Action
                Case TASK_ACTION.TA_GET_VAR, _
                     TASK_ACTION.TA_POLL_VAR

                    Select Case task2.Command.Action
                        Case TASK_ACTION.TA_GET_VAR, _
                             TASK_ACTION.TA_POLL_VAR

                            Select Case CType(task1.Command.Var.Address.EnumID, VARS_SM1W)
                                ' This Case compares against task2's var ID, so two tasks for the
                                ' same var return True before the pair check below is reached.
                                Case CType(task2.Command.Var.Address.EnumID, VARS_SM1W)
                                    Return True

                                Case VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                                    Select Case CType(task2.Command.Var.Address.EnumID, VARS_SM1W)
                                        Case VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                                            Return True
                                        Case Else
                                    End Select

                                Case Else
                            End Select

                        Case Else
                    End Select

                Case Else
            End Select

            Return False
        End Function

        ''' <summary>
        ''' Queues a TA_GET_VAR task at normal priority for the listed vars and returns its async
        ''' result; the device exchange happens later in NetRequest. Vars created in CreateVars but
        ''' not listed here, such as VAR_DL_ROLLOVER and VAR_DL_EEPROM, throw ERR_UNSUPPORTED_VAR.
        ''' </summary>
        Protected Overrides Function ReadVar(ByVal [var] As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As [Calcara].Threading.Tasks.TaskAsyncResult

            Select Case CType([var].Address.EnumID, VARS_SM1W)
                Case VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_FIRMWARE_VERSION, _
                     VARS_SM1W.VAR_TEMPERATURE, _
                     VARS_SM1W.VAR_DL_TIME, VARS_SM1W.VAR_DL_TRIGGERTIME, _
                     VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR, _
                     VARS_SM1W.VAR_MEAN_INTERVAL_SECS
                    Dim task As New TaskSM1W(TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, [var], args)
                    Return TaskAdd(task, Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)

                Case Else
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "ReadVar undefined Var")
            End Select

        End Function

        ''' <summary>
        ''' Queues a TA_SET_VAR task the same way. NetRequest's TA_SET_VAR branch writes only
        ''' VAR_MEAN_INTERVAL_SECS and VAR_DL_TIME; a task for any other var listed here reaches
        ''' that branch's Case Else and throws when it runs.
        ''' </summary>
        Protected Overrides Function WriteVar(ByVal [var] As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As [Calcara].Threading.Tasks.TaskAsyncResult

            Select Case CType([var].Address.EnumID, VARS_SM1W)
                Case VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_FIRMWARE_VERSION, _
                     VARS_SM1W.VAR_DL_TIME, VARS_SM1W.VAR_DL_TRIGGERTIME, _
                     VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR, _
                     VARS_SM1W.VAR_MEAN_INTERVAL_SECS
                    Dim task As New TaskSM1W(TASK_ACTION.TA_SET_VAR, _parent.Parent.Driver, Me, [var], args)
                    Return TaskAdd(task, Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)

                Case Else
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "WriteVar - invalid variable")
            End Select

        End Function

        Protected Overrides Sub VarIsChanged(ByVal [var] As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
        End Sub

        ''' <summary>
        ''' Executes one queued task. Reads update the target var, the datalogger actions run the
        ''' full download, and writes send the value and then mirror it into the var. An unknown var
        ''' throws ERR_UNSUPPORTED_VAR and an unknown action throws ERR_INVALID_FIELD_VAL.
        ''' </summary>
        Protected Overrides Sub NetRequest(ByVal args As [Calcara].Threading.Tasks.TaskCommandEventArgs)
            Dim cmd As TaskCommand = CType(args.Command, TaskCommand)
            Dim TheVar As VARS_SM1W

            Select Case CType(args.Command, TaskCommand).Action

                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                    Tracer.Trace(t.SM1WTaskEx, Diagnostics.TraceLevel.Info, "Reading var {0}", cmd.Var.Address.FullFriendlyAddress)
                    TheVar = cmd.Var.Address.EnumID
                    Select Case TheVar
                        Case VARS_SM1W.VAR_FIRMWARE_VERSION
                            Dim firmware As String = String.Empty
                            ReadFirmware(cmd, firmware)
                            SetVarValueByNetRequest(cmd.Var, firmware)

                        Case VARS_SM1W.VAR_SERIAL_NUMBER
                            Dim serial As String = String.Empty
                            ReadSerialNumber(cmd, serial)
                            SetVarValueByNetRequest(cmd.Var, serial)

                        Case VARS_SM1W.VAR_MEAN_INTERVAL_SECS
                            Dim x As Single
                            ReadMeanInterval(cmd, x)
                            SetVarValueByNetRequest(cmd.Var, x)

                        Case VARS_SM1W.VAR_TEMPERATURE
                            Dim Temp As Single
                            ReadTemperature(cmd, Temp)
                            ' A reading above 84 is discarded by replacing Temp with the var's
                            ' current value, so the var keeps its last accepted reading. For
                            ' example, a decoded 90.5 leaves the var unchanged, while 23.4 is
                            ' stored.
                            If Temp > 84 Then
                                Temp = CSng(cmd.Var.Value)
                            End If
                            SetVarValueByNetRequest(cmd.Var, Temp)

                        Case VARS_SM1W.VAR_DL_TIME
                            Dim sampleDateTime As Date
                            Dim dlCountDown As Double
                            ' Only the device date-time is stored; the countdown returned with it
                            ' is not used on this path.
                            ReadDLTime(cmd, sampleDateTime, dlCountDown)
                            SetVarValueByNetRequest(cmd.Var, sampleDateTime)

                        Case VARS_SM1W.VAR_DL_TRIGGERTIME
                            Dim secs As Double
                            ReadDLTriggerTime(cmd, secs)
                            SetVarValueByNetRequest(cmd.Var, secs)

                        Case VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                            ' Both vars are looked up and set from one ReadEEPROMLastAddress call,
                            ' whichever of the two was requested, which is why ReadTasksAreLinked
                            ' merges tasks for them.
                            Dim Var1 As Var = _vars.ItemFromID(VARS_SM1W.VAR_DL_EEPROM_LASTADDR)
                            Dim Var2 As Var = _vars.ItemFromID(VARS_SM1W.VAR_DL_ROLLOVERCOUNT)
                            Dim dl_rollovercount As Integer
                            Dim dl_eeprom As Int16
                            ReadEEPROMLastAddress(cmd, dl_rollovercount, dl_eeprom)
                            SetVarValueByNetRequest(Var1, dl_rollovercount)
                            SetVarValueByNetRequest(Var2, dl_eeprom)

                        Case Else
                            Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Var")
                    End Select

                ' Both datalogger actions run the same download, which sets the temperature var
                ' itself, so nothing is stored here.
                Case TASK_ACTION.TA_POLL_VAR_DL, TASK_ACTION.TA_GET_VAR_DL
                    ReadDataloggerTemp(cmd)

                Case TASK_ACTION.TA_SET_VAR
                    Select Case CType(cmd.Var.Address.EnumID, VARS_SM1W)
                        Case VARS_SM1W.VAR_MEAN_INTERVAL_SECS
                            ' Value must be taken from Args(0) first, because WriteMeanInterval
                            ' clears and refills cmd.Args with the outgoing bytes. The var is then
                            ' set to the requested value, not to a read-back.
                            Dim Value As Double = CDbl(cmd.Args(0))
                            WriteMeanInterval(Value, cmd)
                            SetVarValueByNetRequest(cmd.Var, Value)
                        Case VARS_SM1W.VAR_DL_TIME
                            Dim Value As Date = CDate(cmd.Args(0))
                            WriteDLTime(Value, cmd)
                            SetVarValueByNetRequest(cmd.Var, Value)
                        Case Else
                            Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "Net Request undefined Var")
                    End Select

                Case Else
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "undefined Action")
            End Select

        End Sub

        ''' <summary>
        ''' Sends the read command for VAR_MEAN_INTERVAL_SECS, then decodes the first four bytes of
        ''' the reply's first return arg as a device-format float via PicFloattoPC. A reply shorter
        ''' than four bytes raises IndexOutOfRangeException in the copy loop.
        ''' </summary>
        Private Sub ReadMeanInterval(ByVal cmd As TaskCommand, ByRef meanInterval As Single)

            SimpleReadRequest(VARS_SM1W.VAR_MEAN_INTERVAL_SECS, cmd)

            Dim RtnbyteArray() As Byte = CType(cmd.RtnArgs(0), Byte())

            Dim W() As Byte = New Byte(3) {}
            For x As Int16 = 0 To 3
                W(x) = RtnbyteArray(x)
            Next

            meanInterval = CommonSM1W.Value.PicFloattoPC(W)

        End Sub

        ''' <summary>
        ''' Downloads new datalogger samples for the temperature var. It reads the sample interval,
        ''' the device's last EEPROM address and the logging start date, and works out where the
        ''' previous download stopped. It then reads EEPROM in capped chunks, decoding two bytes per
        ''' sample into DLEntry items timestamped from the start date. Progress is saved on the var
        ''' after each chunk, so a canceled or failed run resumes from there next time. Cancellation
        ''' is polled after every device exchange and raises ERR_TASK_CANCELED.
        ''' </summary>
        Private Sub ReadDataloggerTemp(ByVal cmd As TaskCommand)

            Dim DLBlock As DLBlock

            Dim W() As Byte = Nothing
            Dim i, n As Int32
            Dim Ti As Double
            Dim CurrentDL_Requested As Int32
            Dim eepromDateTime As Date
            Dim TimeLeftAtSampleTime As Double
            Dim sampleToRequest As Integer
            Dim EEPROM_THRESHOLD As Integer
            Dim sampleRequestedByNetRequest As Integer
            Dim dl_eeprom_readed As Integer
            Dim dl_eeprom As Int16
            Dim dl_DateTime_Readed As Date
            Dim currentDL_Date_Readed As Date
            Dim deviceDateTime As Date
            Dim dlCountDown As Double
            Dim rollover As Boolean = False
            Dim changedInterval As Boolean
            Dim changeRollover As Boolean
            Dim currentTime As Date
            Dim minDateTime As Date
            Dim maxDateTime As Date
            Dim epsilon As TimeSpan


            Dim _var As Var
            _var = _vars.ItemFromID(VARS_SM1W.VAR_TEMPERATURE)
            ' varToDriver carries the download state across calls: the EEPROM position reached and
            ' the logging start date that position belongs to.
            Dim varToDriver As iVarToDriver = CType(_var, iVarToDriver)

            With varToDriver
                dl_eeprom_readed = .DLlastEEPROMReadedEx
                dl_DateTime_Readed = .DLlastStartDateTimeReaded
            End With

            With _var.Datalogger
                sampleRequestedByNetRequest = .SamplesToDownloadByNetRequest
                EEPROM_THRESHOLD = .EepromMemoryThresholdToResetDevice
            End With

            ' TimeLeftAtSampleTime receives the trigger time, used below as the number of seconds
            ' between consecutive samples.
            ReadDLTriggerTime(cmd, TimeLeftAtSampleTime)
            If cmd.Cancel.WaitOne(0, False) Then
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
            End If
            ' CurrentDL_Requested receives the first output of ReadEEPROMLastAddress, the position
            ' the download loop must reach; the second output is not used in this method.
            ReadEEPROMLastAddress(cmd, CurrentDL_Requested, dl_eeprom)
            If cmd.Cancel.WaitOne(0, False) Then
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
            End If
            ReadDLStartLoggingDate(cmd, currentDL_Date_Readed)

            If cmd.Cancel.WaitOne(0, False) Then
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
            End If

            ' Position 6 is where sample data starts. The stored position restarts there when none
            ' is saved (0 or below), when the device address is now behind it, or when the logging
            ' start date differs from the saved one, meaning a new logging run. Only the new-run
            ' case saves the reset immediately.
            If currentDL_Date_Readed = dl_DateTime_Readed Then
                If dl_eeprom_readed <= 0 Then
                    dl_eeprom_readed = 6
                ElseIf CurrentDL_Requested < dl_eeprom_readed Then
                    dl_eeprom_readed = 6
                End If
            Else
                dl_DateTime_Readed = currentDL_Date_Readed
                dl_eeprom_readed = 6
                With varToDriver
                    .DLlastEEPROMReadedEx = dl_eeprom_readed
                    .DLlastStartDateTimeReaded = dl_DateTime_Readed
                End With
            End If

            ' The gap is in the same units as the position and is capped per request by
            ' SamplesToDownloadByNetRequest, 240 by default. For example, position 6 with the
            ' device at 506 gives 500, capped to 240; zero or a negative gap skips the download
            ' entirely.
            sampleToRequest = CurrentDL_Requested - dl_eeprom_readed

            If sampleToRequest > 0 Then

                If sampleToRequest > sampleRequestedByNetRequest Then
                    sampleToRequest = sampleRequestedByNetRequest
                End If
                ' The first sample's time is start date + interval × (position − 6) / 2, two
                ' position units per sample. For example, start 10:00:00, interval 60 s and
                ' position 26 give 10 samples in, so the first time is 10:10:00.
                eepromDateTime = currentDL_Date_Readed.AddSeconds(TimeLeftAtSampleTime * ((dl_eeprom_readed - 6) / 2))

                DLBlock = New DLBlock(eepromDateTime, TimeLeftAtSampleTime)

                ' The device address is re-read on each pass because logging may continue during
                ' the download. The loop ends only when the position equals it exactly.
                While CurrentDL_Requested <> dl_eeprom_readed

                    ReadEEPROMLastAddress(cmd, CurrentDL_Requested, dl_eeprom)
                    If cmd.Cancel.WaitOne(0, False) Then
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
                    End If

                    sampleToRequest = CurrentDL_Requested - dl_eeprom_readed
                    If sampleToRequest > sampleRequestedByNetRequest Then
                        sampleToRequest = sampleRequestedByNetRequest
                    End If

                    ' W receives the raw EEPROM bytes starting at the current position, for the
                    ' capped amount.
                    ReadEEPROM(cmd, dl_eeprom_readed, sampleToRequest, W)
                    If cmd.Cancel.WaitOne(0, False) Then
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
                    End If

                    ' n = length − 2 makes the loop stop at the last complete byte pair, so an odd
                    ' trailing byte is ignored and an empty reply runs no iteration.
                    n = W.Length - 2
                    For i = 0 To n Step 2

                        ' Each sample is a little-endian 16-bit value offset by 32768 and scaled
                        ' in tenths. For example, bytes 250 then 128 give 128 × 256 + 250 = 33018;
                        ' subtracting 32768 leaves 250, and dividing by 10 gives 25.0.
                        Ti = CSng(W(i + 1) * 256 + W(i))

                        Ti -= 32768
                        Ti /= 10

                        DLBlock.Enqueue(New DLEntry(eepromDateTime, Ti))
                        ' Every decoded sample advances the timestamp by one interval, so the next
                        ' chunk continues from the time after the last sample.
                        eepromDateTime = eepromDateTime.AddSeconds(TimeLeftAtSampleTime)

                    Next

                    ' The position advances by the amount requested, not by the number of bytes
                    ' actually returned.
                    dl_eeprom_readed += sampleToRequest

                    ' If the reply holds no whole sample, n is below 0. The block is then not
                    ' handed over and the stored position is not updated in this pass.
                    If n >= 0 Then
                        varToDriver.EnqueueDataLoggerBlock(DLBlock)
                        varToDriver.DLlastEEPROMReadedEx = dl_eeprom_readed
                        ' A fresh block starts at the next sample's time, so each chunk is handed
                        ' to the var separately.
                        DLBlock = New DLBlock(eepromDateTime, TimeLeftAtSampleTime)
                    End If
                    If cmd.Cancel.WaitOne(0, False) Then
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
                    End If
                End While
            End If
            If cmd.Cancel.WaitOne(0, False) Then
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
            End If

            SetVarValueByNetRequest(_var, _var.Value)

            ' changedInterval compares the device's trigger time with the var's configured
            ' Interval; changeRollover becomes true once the position reaches the EEPROM threshold
            ' from settings. Either one triggers the resync block only when
            ' SyncDeviceWithPCAfterDownload is set.
            changedInterval = Not (TimeLeftAtSampleTime = _var.Interval)
            changeRollover = dl_eeprom_readed >= EEPROM_THRESHOLD
            If (changedInterval Or changeRollover) AndAlso _var.Datalogger.SyncDeviceWithPCAfterDownload Then
                '----------------------------------------------------------------------------
                'DO the Initialization Function Here the DeviceTime Must be synchronized with PC Time
                '----------------------------------------------------------------------------
                ReadDLTime(cmd, deviceDateTime, dlCountDown)
                ' The device clock is accepted if it lies within one minute of the PC clock. For
                ' example, at 12:00:00 any device time from 11:59:00 to 12:01:00 is left alone.
                currentTime = DateTime.Now
                epsilon = New TimeSpan(0, 1, 0)
                minDateTime = currentTime.Subtract(epsilon)
                maxDateTime = currentTime.Add(epsilon)
                'Program Rollover and Time
                If changedInterval Then
                    Tracer.Trace(t.SM1WTaskEx, Diagnostics.TraceLevel.Info, "{0} Datalogger Update Trigger", cmd.ToString)
                    ' On an interval change, the rollover flag is written False and the var's
                    ' Interval becomes the new trigger time; WriteDLTriggerTime throws if that
                    ' Interval is zero or not whole minutes. The EEPROM restart runs only when the
                    ' interval is unchanged.
                    WriteDLRollover(rollover, cmd)
                    TimeLeftAtSampleTime = _var.Interval
                    WriteDLTriggerTime(TimeLeftAtSampleTime, cmd)
                ElseIf changeRollover Then
                    Tracer.Trace(t.SM1WTaskEx, Diagnostics.TraceLevel.Info, "{0} Datalogger Reset Eeprom", cmd.ToString)
                    RestartEeprom(cmd)
                End If

                ' The clock is written only when the device time falls outside the one-minute
                ' window.
                If deviceDateTime < minDateTime Or deviceDateTime > maxDateTime Then
                    Tracer.Trace(t.SM1WTaskEx, Diagnostics.TraceLevel.Info, "{0} Datalogger Update DateTime {1} to now {2}", cmd.ToString, deviceDateTime, currentTime)
                    WriteDLTime(currentTime, cmd)
                End If
                '----------------------------------------------------------------------------

                dl_eeprom_readed = 0
                ' Saving position 0 makes the next download restart at 6 through the none-saved
                ' case above.
                varToDriver.DLlastEEPROMReadedEx = dl_eeprom_readed

            End If

        End Sub

        ''' <summary>
        ''' Reads the temperature var; the reply's first return arg holds two device-format floats,
        ''' and Temp is decoded from bytes 0–3. The loop also copies bytes 4–7, so a reply shorter
        ''' than eight bytes raises IndexOutOfRangeException.
        ''' </summary>
        Private Sub ReadTemperature(ByVal cmd As TaskCommand, ByRef Temp As Single)

            SimpleReadRequest(VARS_SM1W.VAR_TEMPERATURE, cmd)

            Dim RtnbyteArray() As Byte = CType(cmd.RtnArgs(0), Byte())
            Dim W() As Byte = New Byte(3) {}
            Dim X() As Byte = New Byte(3) {}

            For i As Int16 = 0 To 3
                W(i) = RtnbyteArray(i)
                X(i) = RtnbyteArray(i + 4)
            Next

            Temp = CommonSM1W.Value.PicFloattoPC(W)
            Dim Humidity As Single = CommonSM1W.Value.PicFloattoPC(X)

        End Sub

        ''' <summary>
        ''' Builds a write for VAR_MEAN_INTERVAL_SECS. cmd.Args is cleared and refilled with the
        ''' var's write-command bytes followed by the value as a four-byte device float. The var's
        ''' ProtocolConfig is then applied to cmd and the driver request is sent. secs is narrowed
        ''' to Single before conversion.
        ''' </summary>
        Private Sub WriteMeanInterval(ByVal secs As Double, ByVal cmd As TaskCommand)

            Dim TeA As New Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)

            Dim varWrite() As Byte = WriteCommands(VARS_SM1W.VAR_MEAN_INTERVAL_SECS)

            Dim W() As Byte = New Byte(3) {}
            CommonSM1W.Value.SinglePCtoPicFloat(CSng(secs), W)

            Dim RA As CALRAVEL.Nodes.Tasks.TaskCommand = cmd
            With RA.Args
                .Clear()
                .Add(varWrite)
                .Add(W)
            End With

            cmd.ProtocolConfig = _vars.ItemFromID(CShort(VARS_SM1W.VAR_MEAN_INTERVAL_SECS)).ProtocolConfig
            cmd.DriverRequest(TeA)

        End Sub

        ''' <summary>
        ''' Sends the datalogger trigger interval as three bytes, seconds, minutes and hours, after
        ''' the var's write-command bytes. secs must be a non-zero whole number of minutes,
        ''' otherwise ERR_INVALID_FIELD_VAL is thrown before anything is sent. For a span of 1 h 30
        ''' min the payload is {0, 30, 1}.
        ''' </summary>
        Protected Overrides Sub WriteDLTriggerTime(ByVal secs As Double, ByVal cmd As TaskCommand)

            Dim TeA As New Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)
            Dim varWrite() As Byte = WriteCommands(VARS_SM1W.VAR_DL_TRIGGERTIME)
            Dim X() As Byte
            Dim ticks As Int64
            Dim Hours, Minutes, Seconds As Int32

            Dim timeSpanEx As TimeSpanEx
            If (secs Mod 60) > 0 OrElse secs = 0 Then
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "Interval")
            End If

            timeSpanEx = New TimeSpanEx(secs)
            With timeSpanEx.TimeSpan
                ticks = .Days
                Hours = .Hours
                Minutes = .Minutes
                Seconds = .Seconds
            End With
            X = New Byte() {CByte(Seconds), CByte(Minutes), CByte(Hours)}

            With cmd.Args
                .Clear()
                .Add(varWrite)
                .Add(X)
            End With
            cmd.ProtocolConfig = _vars.ItemFromID(CShort(VARS_SM1W.VAR_DL_TRIGGERTIME)).ProtocolConfig
            cmd.DriverRequest(TeA)

        End Sub

        Private Sub SimAnalizeDataResult(ByVal Var As CALRAVEL.Nodes.Vars.Var, ByVal cmd As TaskCommand)

        End Sub

        ''' <summary>
        ''' Each Get builds a new fSM1WPT100DL window and binds it to this device through Init.
        ''' </summary>
        Protected Overrides ReadOnly Property DeviceWindowInstance() As iDeviceWindow
            Get
                Dim w As iDeviceWindow = New fSM1WPT100DL
                w.Init(Me)
                Return w
            End Get
        End Property

        ''' <summary>
        ''' Registers this device's vars in _vars, as plain vars or as SimVarAnalog when the
        ''' address's NetConfig is simulating. TheVarAddress is reused: ID and EnumID are
        ''' overwritten before each add. VarConfig has DataloggerSupported False for every var
        ''' except temperature, which is added last after the flag is switched on. Small vars take
        ''' the driver's short-operation protocol settings, and VAR_DL_EEPROM takes the long one.
        ''' </summary>
        Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)

            Dim driver As Drivers.Driver = Parent.Parent.Driver
            Dim protocolShortOperation As Drivers.ProtocolConfig = driver.DefaultShortOperation
            Dim protocolLongOperation As Drivers.ProtocolConfig = driver.DefaultLongOperation
            Dim varcfg As VarConfig
            Dim newVar As Var

            If Not TheVarAddress.NetConfig.Simulating Then
                '
                'No Datalogger Budddy Variables
                '
                varcfg.DataloggerSupported = False
                TheVarAddress.VarConfig = varcfg
                TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_MEAN_INTERVAL_SECS)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                ' Mean interval and DL time are the only vars marked as both readable and
                ' writable, in both branches.
                CType(newVar, iVarToDriver).SetVarValueOpeSupported(VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_TIME)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                CType(newVar, iVarToDriver).SetVarValueOpeSupported(VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_TRIGGERTIME)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_ROLLOVER)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                'Not_Performing IF Rollover False
                Me.SetVarValueByNetRequest(newVar, False)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_ROLLOVERCOUNT)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_EEPROM_LASTADDR)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolShortOperation)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_EEPROM)
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(protocolLongOperation)
                varcfg.DataloggerSupported = True
                TheVarAddress.VarConfig = varcfg
                TheVarAddress.ID = VARS_SM1W.VAR_TEMPERATURE.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_TEMPERATURE)
                newVar = _vars.Add(Me, TheVarAddress)
                ' In this branch temperature uses the long-operation protocol settings; the
                ' simulated branch gives it the short ones.
                newVar.ProtocolConfig.GetValuesFrom(protocolLongOperation)

                ' The EEPROM threshold is read from the parent's settings under a per-var key,
                ' defaulting to _DEF_DL_EEPROM_MEMORY_THRESHOLD, and is then written back with
                ' PutSetting. ReadDataloggerTemp compares the download position against it to
                ' decide on an EEPROM restart.
                Dim settingName As String = newVar.Address.FullAddress & "/RW/eepromMemoryThresholdToResetDevice"
                Dim _DL_EEPROM_MEMORY_THRESHOLD As Integer
                With _parent.Parent.Settings
                    .GetSetting(settingName, _DEF_DL_EEPROM_MEMORY_THRESHOLD, _DL_EEPROM_MEMORY_THRESHOLD)
                    .PutSetting(settingName, _DL_EEPROM_MEMORY_THRESHOLD)
                    With newVar.Datalogger
                        ' The per-request cap is set to the 240 default here rather than read from
                        ' settings.
                        .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                        .EepromMemoryThresholdToResetDevice = _DL_EEPROM_MEMORY_THRESHOLD
                    End With
                End With
            Else
                '
                'No Datalogger Budddy Variables
                '
                varcfg.DataloggerSupported = False
                TheVarAddress.VarConfig = varcfg
                TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_SERIAL_NUMBER)
                Dim v As New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_FIRMWARE_VERSION)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                TheVarAddress.ID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_MEAN_INTERVAL_SECS)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                CType(v, iVarToDriver).SetVarValueOpeSupported(VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_TIME)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                CType(v, iVarToDriver).SetVarValueOpeSupported(VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_TRIGGERTIME)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_ROLLOVER)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                SetVarValueByNetRequest(v, False)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_ROLLOVERCOUNT)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_EEPROM_LASTADDR)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_DL_EEPROM)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolLongOperation)
                _vars.Add(v)
                varcfg.DataloggerSupported = True
                TheVarAddress.VarConfig = varcfg
                'End Datalogger
                TheVarAddress.ID = VARS_SM1W.VAR_TEMPERATURE.ToString
                TheVarAddress.EnumID = CShort(VARS_SM1W.VAR_TEMPERATURE)
                v = New SimVarAnalog(Me, TheVarAddress)
                v.ProtocolConfig.GetValuesFrom(protocolShortOperation)
                _vars.Add(v)

                ' The simulated branch keeps its threshold under a separate /Simulate key, so real
                ' and simulated setups of the same address do not share it.
                Dim settingName As String = v.Address.FullAddress & "/Simulate/RW/eepromMemoryThresholdToResetDevice"
                Dim _DL_EEPROM_MEMORY_THRESHOLD As Integer
                With _parent.Parent.Settings
                    .GetSetting(settingName, _DEF_DL_EEPROM_MEMORY_THRESHOLD, _DL_EEPROM_MEMORY_THRESHOLD)
                    .PutSetting(settingName, _DL_EEPROM_MEMORY_THRESHOLD)
                End With
                With v.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DL_EEPROM_MEMORY_THRESHOLD
                End With
            End If

        End Sub


        ''' <summary>
        ''' Fills in the device type, model and origin before InitBase runs, then names the device
        ''' from the var address's friendly address.
        ''' </summary>
        Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
            '
            'Here DEVICE_TYPE and DEVICE_MODEL,ecc. can be Setted by the Device Instance
            '
            _deviceType = DEVICE_TYPE.DEVICE_TYPE_ANALOG
            With EnumsEx.Value
                _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_PT100DL)
                _enumDeviceModel = DEVICE_MODEL_SM1W.DM_PT100DL
                _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
            End With
            MyBase.InitBase(TheParent, TheVarAddress)
            Name = "Smart1 Wired PT100 Datalogger " & TheVarAddress.FullFriendlyAddress

        End Sub

        Protected Overrides Sub Terminate()
        End Sub

    End Class
End Namespace
