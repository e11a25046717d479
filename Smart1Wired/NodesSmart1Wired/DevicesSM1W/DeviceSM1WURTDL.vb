' Drives a Smart1 Wired URT device with a datalogger: it defines the device's vars, turns reads
' into queued driver tasks and answers those tasks by talking to the device. Live reads return
' temperature, relative humidity and heater status in one response, and dew point is computed on
' the PC from the first two. Datalogger requests download the device EEPROM in chunks, decode each
' 4-byte record into temperature, humidity and dew point samples, and hand them to the vars as
' timestamped blocks through the nested DataloggerData class. A checkpoint (last EEPROM address
' read plus the logging start time) is stored on the temperature var so each download resumes
' where the previous one stopped. After a download the device may be resynchronised: trigger
' interval, EEPROM reset and clock are rewritten when they drift from the PC-side settings.
Option Explicit On

Imports CALRAVEL
Imports Peldedor.Galvalia.NetTrace

Namespace NodesSmart1Wired.DevicesSM1W

Public Class DeviceSM1WURTDL
    Inherits DeviceSM1WURT

    ''' <summary>
    ''' Upper bound on the EEPROM address span requested per ReadEEPROM call; with 4 bytes per
    ''' record, 240 means at most 60 records per chunk.
    ''' </summary>
    Private Const _DEF_DataloggerSamplesToDownloadByNetRequest As Int32 = 240

    ''' <summary>
    ''' Tells the task queue whether two get/poll tasks can be served by one device read: any var is
    ''' linked to itself, and temperature and relative humidity are linked to each other because
    ''' NetRequest fills both from a single response. Any other pair, or any non-read action,
    ''' returns False.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(ByVal Task1 As CALRAVEL.Nodes.Tasks.Task, ByVal Task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean
        Select Case Task1.Command.Action
            Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR
                Select Case Task2.Command.Action
                    Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR
                        Dim Var1 As VARS_SM1W = CType(Task1.Command.Var.Address.EnumID, VARS_SM1W)
                        Dim Var2 As VARS_SM1W = CType(Task2.Command.Var.Address.EnumID, VARS_SM1W)
                        If Var1 = Var2 Then
                            Return True
                        Else
                            Select Case Var1
                                Case VARS_SM1W.VAR_URT_TEMPERATURE, VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY
                                    Select Case Var2
                                        Case VARS_SM1W.VAR_URT_TEMPERATURE, VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY
                                            Return True
                                    End Select
                            End Select
                        End If
                End Select
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Only the six directly readable vars are accepted; each becomes a TA_GET_VAR task at normal
    ''' priority whose completion is tracked by the returned async result. Any other var, including
    ''' the datalogger configuration vars, throws ERR_NOT_FOUND.
    ''' </summary>
    Protected Overrides Function ReadVar(ByVal [Var] As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        Dim rtn As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        Dim task As Smart1Wired.NodesSmart1Wired.TasksSmart1Wired.TaskSM1W
        Dim ThisVar As VARS_SM1W = CType([Var].Address.EnumID, VARS_SM1W)
        Select Case ThisVar
            Case VARS_SM1W.VAR_FIRMWARE_VERSION, VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_URT_TEMPERATURE, VARS_SM1W.VAR_URT_DEWPOINT, VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, VARS_SM1W.VAR_URT_HEATHER_STATUS
                task = New Smart1Wired.NodesSmart1Wired.TasksSmart1Wired.TaskSM1W(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, Me, [Var], args)
                rtn = TaskAdd(task, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)
            Case Else
                Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_NOT_FOUND, "ReadVar undefined Var")
        End Select
        Return rtn
    End Function

    Protected Overrides Function WriteVar(ByVal [Var] As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
        Return Nothing
    End Function


    Protected Overrides Sub VarIsChanged(ByVal [Var] As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
    End Sub

    ''' <summary>
    ''' Runs a queued task against the device. Reads of any of the four measurement vars cause one
    ''' device exchange and publish all four values, so a single request refreshes the whole set.
    ''' Datalogger get/poll actions go to ReadDatalogger, and any other action is passed to the base
    ''' device.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
        Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand = args.Command
        Select Case cmd.Action
            Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR
                ' Logged before the var is resolved, so unknown vars still leave a trace entry
                ' before the exception below.
                Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading var {0}", cmd.Var.Address.FullFriendlyAddress)
                Dim var As VARS_SM1W = CType(cmd.Var.Address.EnumID, VARS_SM1W)
                Select Case var
                    Case VARS_SM1W.VAR_FIRMWARE_VERSION
                        Dim Firmware As String = String.Empty
                        ReadFirmware(cmd, Firmware)
                        SetVarValueByNetRequest(cmd.Var, Firmware)
                    Case VARS_SM1W.VAR_SERIAL_NUMBER
                        Dim SerialNumber As String = String.Empty
                        ReadSerialNumber(cmd, SerialNumber)
                        SetVarValueByNetRequest(cmd.Var, SerialNumber)
                    Case VARS_SM1W.VAR_URT_TEMPERATURE, VARS_SM1W.VAR_URT_DEWPOINT, VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, VARS_SM1W.VAR_URT_HEATHER_STATUS
                        Dim Temperatura As Single, RelativeHumidit As Single, DewPoint As Single, HeatherOn As Boolean
                        ' One exchange yields temperature, humidity, dew point and heater status;
                        ' all four are published below, whichever of them was requested.
                        ReadOgniCò(cmd, Temperatura, RelativeHumidit, DewPoint, HeatherOn)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_TEMPERATURE, Temperatura)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, RelativeHumidit)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_DEWPOINT, DewPoint)
                        SetVarValueByNetRequest(VARS_SM1W.VAR_URT_HEATHER_STATUS, HeatherOn)
                    Case Else
                        Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_NOT_FOUND, "undefined Var")
                End Select

            Case CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR_DL, CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR_DL
                ReadDatalogger(cmd)
            Case Else
                MyBase.NetRequest(args)
        End Select
    End Sub

    ''' <summary>
    ''' Decodes the live-reading response taken from cmd.RtnArgs(0): bytes 0-3 hold temperature and
    ''' bytes 4-7 relative humidity, each as a 4-byte PIC-format float converted by PicFloattoPC,
    ''' and byte 8 is the heater flag. The response must therefore be at least 9 bytes long, or
    ''' indexing fails.
    ''' </summary>
    Private Sub ReadOgniCò(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef Ch1LogTemp As Single, ByRef Ch1LogRelativeHumidity As Single, ByRef Ch1LogDewPoint As Single, ByRef Ch4HeatherStatus As Boolean)
        Dim bytes1() As Byte
        Dim c1ar(3) As Byte, c2ar(3) As Byte
        SimpleReadRequest(VARS_SM1W.VAR_URT_TEMPERATURE, cmd)
        bytes1 = CType(cmd.RtnArgs(0), Byte())
        For Ix As Int32 = 0 To 3
            c1ar(Ix) = bytes1(Ix)
            c2ar(Ix) = bytes1(Ix + 4)
        Next
        With CommonSM1W.Value
            Ch1LogTemp = .PicFloattoPC(c1ar)
            Ch1LogRelativeHumidity = .PicFloattoPC(c2ar)
            ' Dew point is not sent by the device; it is derived from the humidity and temperature
            ' just decoded.
            Ch1LogDewPoint = .DewPointOf(Ch1LogRelativeHumidity, Ch1LogTemp)
        End With
        ' Any non-zero byte means the heater is on; only exactly 0 reads as off.
        Ch4HeatherStatus = Not (bytes1(8) = 0)
    End Sub

    ''' <summary>
    ''' Downloads new datalogger records for temperature, humidity and dew point. The EEPROM is
    ''' treated as byte addresses where records begin at address 6 and each record is 4 bytes, so a
    ''' record's timestamp is the logging start time plus interval × (address − 6) / 4. Every device
    ''' exchange is followed by a cancel check that throws ERR_TASK_CANCELED, so a cancelled task
    ''' stops between exchanges without saving a partially read chunk.
    ''' </summary>
    Private Sub ReadDatalogger(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
        Dim moreblockstoread As Boolean = False
        Dim PacketBuffer() As Byte = Nothing
        Dim PacketCount, BytesToRead, DeltaVal As Int32, mSingle As Double, Ch1LogTemp, Ch1LogRelativeHumidity, DewPoint As Single
        Dim DataBlocks As New DataloggerData(_vars)
        With DataBlocks
            Dim vit As CALRAVEL.Nodes.Vars.Internal.iVarToDriver
            Dim SamplesToDownload, LastEeepromAddress As Int32
            Dim rolloverCount As Short
            Dim VarAName As String
            Dim Ch1Ch2Ch3Ch4TriggerValue As Double
            Dim IsTimeBroken As Boolean, IsTimeBefore As Boolean
            Dim StartLoggingDatetime, rtc As DateTime
            Dim RtcSecs As Double
            Dim supportDlTime As TimeSpan

            Dim SamplesAdded As Int32

            Dim TimeBaseMin As Int32

            ' Loads the resume checkpoint kept on the temperature var: the EEPROM address reached
            ' by the last download and the logging start time it belonged to.
            vit = .VarITD(VARS_SM1W.VAR_URT_TEMPERATURE)
            SamplesAdded = vit.DLlastEEPROMReadedEx
            StartLoggingDatetime = vit.DLlastStartDateTimeReaded
            vit = Nothing

            With .Var(VARS_SM1W.VAR_URT_TEMPERATURE)
                VarAName = .Address.FullFriendlyAddress
                With .Datalogger
                    SamplesToDownload = .SamplesToDownloadByNetRequest
                    ' TimeBaseMin actually holds the EEPROM fill threshold; once the device's last
                    ' address reaches it the EEPROM is reset after the download.
                    TimeBaseMin = .EepromMemoryThresholdToResetDevice
                End With
            End With

            ' Trigger interval (seconds between samples), last written address and device logging
            ' start time are read in this order before any data, because the resume decision and
            ' timestamps below need all three.
            ReadDLTriggerTime(cmd, Ch1Ch2Ch3Ch4TriggerValue)
            If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
            Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Readed Trigger: {0}", Ch1Ch2Ch3Ch4TriggerValue)
            ReadEEPROMLastAddress(cmd, LastEeepromAddress, rolloverCount)
            If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
            Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Readed rollovercount: {0}", rolloverCount)
            ReadDLStartLoggingDate(cmd, rtc)
            If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
            Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Readed Start time: {0}", rtc)

            ' Same start time means the same logging session, so the checkpoint is kept unless it
            ' is unset (0 or less) or lies beyond the device's last address, in which case reading
            ' restarts from the first record at 6.
            If rtc = StartLoggingDatetime Then
                If SamplesAdded <= 0 Then
                    SamplesAdded = 6
                ElseIf LastEeepromAddress < SamplesAdded Then
                    SamplesAdded = 6
                End If
            Else
                StartLoggingDatetime = rtc
                SamplesAdded = 6
                With .VarITD(VARS_SM1W.VAR_URT_TEMPERATURE)
                    .DLlastEEPROMReadedEx = SamplesAdded
                    .DLlastStartDateTimeReaded = StartLoggingDatetime
                End With
            End If

            ' DeltaVal is the address span still unread; 0 or less means nothing new, so no blocks
            ' are built or saved.
            DeltaVal = LastEeepromAddress - SamplesAdded

            If DeltaVal > 0 Then
                If DeltaVal > SamplesToDownload Then DeltaVal = SamplesToDownload

                ' Timestamp of the first unread record, e.g. start 10:00:00, interval 600 s,
                ' checkpoint 46: (46 − 6) / 4 = 10 records already read, so the next record is
                ' 10:00:00 + 6000 s = 11:40:00.
                rtc = (StartLoggingDatetime.AddSeconds((Ch1Ch2Ch3Ch4TriggerValue * ((SamplesAdded - 6) / 4))))
                .BuildBlocks(rtc, Ch1Ch2Ch3Ch4TriggerValue)
                ' The last address is re-read each pass, so records logged while the download is
                ' running are also fetched; the loop ends only when the checkpoint equals the
                ' device's last address.
                Do While LastEeepromAddress <> SamplesAdded
                    ReadEEPROMLastAddress(cmd, LastEeepromAddress, rolloverCount)
                    If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
                    DeltaVal = LastEeepromAddress - SamplesAdded
                    If DeltaVal > SamplesToDownload Then DeltaVal = SamplesToDownload

                    ReadEEPROM(cmd, SamplesAdded, DeltaVal, PacketBuffer)
                    If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)

                    ' Records are walked 4 bytes at a time; for an empty buffer BytesToRead
                    ' becomes −4, the loop body is skipped and no block is saved for this pass.
                    BytesToRead = PacketBuffer.Length - 4
                    For PacketCount = 0 To BytesToRead Step 4
                        ' Each channel is a little-endian 16-bit value offset by 32768 in tenths:
                        ' bytes 0x2C, 0x81 give 0x812C = 33068, minus 32768 = 300, divided by 10 =
                        ' 30.0.
                        mSingle = CInt(PacketBuffer(PacketCount + 1)) * 256 + CInt(PacketBuffer(PacketCount))
                        mSingle -= 32768
                        mSingle /= 10
                        Ch1LogTemp = mSingle
                        .AddEntry(VARS_SM1W.VAR_URT_TEMPERATURE, rtc, Ch1LogTemp)

                        mSingle = CInt(PacketBuffer(PacketCount + 3)) * 256 + CInt(PacketBuffer(PacketCount + 2))
                        mSingle -= 32768
                        mSingle /= 10
                        Ch1LogRelativeHumidity = mSingle
                        .AddEntry(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, rtc, Ch1LogRelativeHumidity)

                        ' As with live reads, dew point is computed from the decoded humidity and
                        ' temperature rather than stored in the EEPROM.
                        DewPoint = CommonSM1W.Value.DewPointOf(Ch1LogRelativeHumidity, Ch1LogTemp)
                        .AddEntry(VARS_SM1W.VAR_URT_DEWPOINT, rtc, DewPoint)


                        Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Readed {0} {1}", rtc, Ch1LogTemp)
                        ' Consecutive records are one trigger interval apart, so the timestamp
                        ' advances by exactly that many seconds per record.
                        rtc = rtc.AddSeconds(Ch1Ch2Ch3Ch4TriggerValue)
                    Next
                    Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Readed until {0}, {1}/{2}", rtc, SamplesAdded, LastEeepromAddress)
                    ' The checkpoint advances by the span requested, not by the bytes actually
                    ' returned.
                    SamplesAdded += DeltaVal
                    ' After a non-empty chunk the finished blocks are handed to the vars, fresh
                    ' blocks start at the next record's timestamp, the temperature value is
                    ' republished, and the checkpoint is stored so an interrupted download later
                    ' resumes after this chunk.
                    If BytesToRead >= 0 Then
                        .SaveBlocks()
                        .BuildBlocks(rtc, Ch1Ch2Ch3Ch4TriggerValue)
                        SetVarValueByNetRequest(.Var(VARS_SM1W.VAR_URT_TEMPERATURE), .Var(VARS_SM1W.VAR_URT_TEMPERATURE).Value)
                        .VarITD(VARS_SM1W.VAR_URT_TEMPERATURE).DLlastEEPROMReadedEx = SamplesAdded
                    End If
                    If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
                Loop
            End If
            If cmd.Cancel.WaitOne(0, False) Then Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_TASK_CANCELED)
            ' Resynchronisation is considered when the device's trigger interval differs from the
            ' temperature var's configured interval, or when the EEPROM has reached the fill
            ' threshold, and only if the var asks to sync the device after download.
            IsTimeBroken = Ch1Ch2Ch3Ch4TriggerValue <> .Var(VARS_SM1W.VAR_URT_TEMPERATURE).Interval
            IsTimeBefore = LastEeepromAddress >= TimeBaseMin
            If ((IsTimeBroken) Or (IsTimeBefore)) AndAlso (.Var(VARS_SM1W.VAR_URT_TEMPERATURE).Datalogger.SyncDeviceWithPCAfterDownload) Then
                ' ReadDLTime fills StartLoggingDatetime with the device clock, which the
                ' one-minute window check below compares against the PC clock.
                ReadDLTime(cmd, StartLoggingDatetime, RtcSecs)
                Dim Ora = Now
                ' Device time is accepted if it lies within one minute either side of the PC time;
                ' e.g. with PC time 12:00:00 anything from 11:59:00 to 12:01:00 is left alone.
                supportDlTime = New TimeSpan(0, 1, 0)
                Dim start3 = Ora.Subtract(supportDlTime)
                Dim end3 = Ora.Add(supportDlTime)
                If IsTimeBroken Then
                    Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & "Datalogger Update Trigger")
                    ' A changed interval is applied by writing the rollover flag and then the new
                    ' trigger time; the EEPROM reset is done only when the interval is unchanged.
                    WriteDLRollover(moreblockstoread, cmd)
                    Ch1Ch2Ch3Ch4TriggerValue = .Var(VARS_SM1W.VAR_URT_TEMPERATURE).Interval
                    WriteDLTriggerTime(Ch1Ch2Ch3Ch4TriggerValue, cmd)
                ElseIf IsTimeBefore Then
                    Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Datalogger Reset Eeprom")
                    RestartEeprom(cmd)
                End If
                If (StartLoggingDatetime < start3) Or (StartLoggingDatetime > end3) Then
                    Tracer.Trace(t.SM1WReadDatalogger, TraceLevel.Info, VarAName & " Datalogger Update DateTime {0} to now {1}", StartLoggingDatetime, Ora)
                    WriteDLTime(Ora, cmd)
                End If
                ' The checkpoint is cleared after any resync; the next download then sees a value
                ' of 0 or less and starts again from address 6.
                SamplesAdded = 0
                .VarITD(VARS_SM1W.VAR_URT_TEMPERATURE).DLlastEEPROMReadedEx = SamplesAdded
            End If

        End With

    End Sub

    ''' <summary>
    ''' Writes the logging interval to the device. The interval must be a non-zero whole number of
    ''' minutes, otherwise ERR_NOT_FOUND is thrown before anything is sent. It is sent as three
    ''' bytes: seconds, minutes, hours, e.g. 5400 s gives {0, 30, 1}.
    ''' </summary>
    Protected Overrides Sub WriteDLTriggerTime(ByVal secs As Double, ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
        Dim eArgs As New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)
        Dim cfgTime() As Byte = WriteCommands(VARS_SM1W.VAR_DL_TRIGGERTIME)
        Dim dataTime As Byte()

        If secs Mod 60 > 0 OrElse secs = 0 Then
            Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_NOT_FOUND, "Interval")
        Else
            Dim supportDlTime As New Peldedor.Adranon.ValueTypes.TimeSpanEx(secs)
            Dim Days As Long = supportDlTime.TimeSpan.Days
            Dim Hours As Integer = supportDlTime.TimeSpan.Hours
            Dim Minutes As Integer = supportDlTime.TimeSpan.Minutes
            Dim Seconds As Integer = supportDlTime.TimeSpan.Seconds
            dataTime = New Byte() {CByte(Seconds), CByte(Minutes), CByte(Hours)}
        End If

        ' The command's argument list is replaced with the write-command bytes for the
        ' trigger-time var followed by the data bytes, the layout DriverRequest sends.
        With cmd.Args
            .Clear()
            .Add(cfgTime)
            .Add(dataTime)
        End With

        ' The trigger-time var's protocol settings are used so the request follows that var's
        ' timing rather than the task's original one.
        cmd.ProtocolConfig = _vars.ItemFromID(VARS_SM1W.VAR_DL_TRIGGERTIME).ProtocolConfig

        cmd.DriverRequest(eArgs)

    End Sub

    Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Registers the device's vars on either real or simulated vars. Configuration and
    ''' EEPROM-address vars use the driver's short-operation protocol settings, while the EEPROM
    ''' contents and the measurement vars use the long-operation ones. The same VarAddress object is
    ''' reused for every var, with only its ID, EnumID and VarConfig changed between Add calls.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
        Dim ThisVar As CALRAVEL.Nodes.Vars.Var
        Dim WriteShortTask, ReadLongTask As CALRAVEL.Nodes.Drivers.ProtocolConfig
        Dim varCfg As New CALRAVEL.Nodes.Vars.VarConfig
        With Parent.Parent.Driver
            WriteShortTask = .DefaultShortOperation
            ReadLongTask = .DefaultLongOperation
        End With

        varCfg.DataloggerSupported = True
        If Not TheVarAddress.NetConfig.Simulating Then
            TheVarAddress.VarConfig = varCfg
            TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)

            TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)

            TheVarAddress.ID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            ' Interval and device-time vars are marked as writable through the driver interface.
            DirectCast(ThisVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TIME
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            DirectCast(ThisVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TRIGGERTIME
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVER
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            ' The rollover flag starts as False.
            SetVarValueByNetRequest(ThisVar, False)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(WriteShortTask)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(ReadLongTask)

            varCfg.DataloggerSupported = True
            TheVarAddress.VarConfig = varCfg
            TheVarAddress.ID = VARS_SM1W.VAR_URT_TEMPERATURE.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_TEMPERATURE
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(ReadLongTask)
            Dim EepromMemoryThresholdToResetDevice As Int32
            ' The EEPROM reset threshold is a per-device setting keyed under the temperature var's
            ' address; it is read with a default and then written back, so the key always exists
            ' in the settings store afterwards.
            Dim Keypath As String = ThisVar.Address.FullAddress & "/RW/eepromMemoryThresholdToResetDevice"
            With _parent.Parent.Settings
                .GetSetting(Keypath, _DEF_DL_EEPROM_MEMORY_THRESHOLD, EepromMemoryThresholdToResetDevice)
                .PutSetting(Keypath, EepromMemoryThresholdToResetDevice)
            End With
            ' Temperature, humidity and dew point all share the same chunk size and reset
            ' threshold, since ReadDatalogger reads them from the same records.
            With ThisVar.Datalogger
                .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                .EepromMemoryThresholdToResetDevice = EepromMemoryThresholdToResetDevice
            End With

            TheVarAddress.ID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(ReadLongTask)
            With ThisVar.Datalogger
                .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                .EepromMemoryThresholdToResetDevice = EepromMemoryThresholdToResetDevice
            End With

            TheVarAddress.ID = VARS_SM1W.VAR_URT_DEWPOINT.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_DEWPOINT
            ThisVar = _vars.Add(Me, TheVarAddress)
            ThisVar.ProtocolConfig.GetValuesFrom(ReadLongTask)
            With ThisVar.Datalogger
                .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                .EepromMemoryThresholdToResetDevice = EepromMemoryThresholdToResetDevice
            End With

        Else

            ' In simulation the configuration vars get no datalogger support; only the temperature
            ' var below is created with it, and this branch creates no humidity or dew point var.
            varCfg.DataloggerSupported = False
            TheVarAddress.VarConfig = varCfg
            TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
            Dim sVar As New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)

            TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)

            TheVarAddress.ID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_MEAN_INTERVAL_SECS
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)
            DirectCast(sVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TIME
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)
            DirectCast(sVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TRIGGERTIME
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVER
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)
            SetVarValueByNetRequest(sVar, False)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(WriteShortTask)
            _vars.Add(sVar)

            TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(ReadLongTask)
            _vars.Add(sVar)

            varCfg.DataloggerSupported = True
            TheVarAddress.VarConfig = varCfg
            TheVarAddress.ID = VARS_SM1W.VAR_URT_TEMPERATURE.ToString
            TheVarAddress.EnumID = VARS_SM1W.VAR_URT_TEMPERATURE
            sVar = New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress)
            sVar.ProtocolConfig.GetValuesFrom(ReadLongTask)
            _vars.Add(sVar)
            ' Simulated devices keep their threshold under a separate "/Simulate" key so they do
            ' not share the real device's setting.
            Dim Keypath As String = sVar.Address.FullAddress & "/Simulate/RW/eepromMemoryThresholdToResetDevice"
            Dim EepromMemoryThresholdToResetDevice As Int32
            With _parent.Parent.Settings
                .GetSetting(Keypath, _DEF_DL_EEPROM_MEMORY_THRESHOLD, EepromMemoryThresholdToResetDevice)
                .PutSetting(Keypath, EepromMemoryThresholdToResetDevice)
            End With
            With sVar.Datalogger
                .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                .EepromMemoryThresholdToResetDevice = EepromMemoryThresholdToResetDevice
            End With


        End If
    End Sub

    ''' <summary>
    ''' Device type, model and origin are set before InitBase runs; the display name is built
    ''' afterwards from the var address.
    ''' </summary>
    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
        _deviceType = CALRAVEL.Nodes.Devices.DEVICE_TYPE.DEVICE_TYPE_ANALOG
        With Peldedor.Adranon.ValueTypes.EnumsEx.Value
            _deviceModel = .EnumItemToString(DEVICE_MODEL_SM1W.DM_URT_DL)
            _enumDeviceModel = DEVICE_MODEL_SM1W.DM_URT_DL
            _deviceOrigin = .EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)
        End With
        MyBase.InitBase(TheParent, TheVarAddress)
        Name = "Smart1 Wired URT DL " & TheVarAddress.FullFriendlyAddress
    End Sub

    Protected Overrides Sub Terminate()
    End Sub

    ''' <summary>
    ''' Groups the three logged vars so one download can fill parallel blocks for temperature,
    ''' humidity and dew point and hand them over together.
    ''' </summary>
    Private Class DataloggerData

        Inherits CALRAVEL.Nodes.Vars.Datalogger.DLMultiBlocks(Of VARS_SM1W)

        ''' <summary>
        ''' Discards any current blocks and starts one empty block per logged var, all with the same
        ''' start time and interval, so entries added for one record line up across the three vars.
        ''' </summary>
        Public Overrides Sub BuildBlocks(ByVal StartDatetime As Date, ByVal Interval As Double)
            _kpBl.Clear()
            _kpBl.Add(VARS_SM1W.VAR_URT_TEMPERATURE, New StruttureDati.Datalogger.DLBlock(StartDatetime, Interval))
            _kpBl.Add(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, New StruttureDati.Datalogger.DLBlock(StartDatetime, Interval))
            _kpBl.Add(VARS_SM1W.VAR_URT_DEWPOINT, New StruttureDati.Datalogger.DLBlock(StartDatetime, Interval))
        End Sub

        ''' <summary>
        ''' Queues each var's current block on that var; BuildBlocks must be called again before
        ''' more entries are added.
        ''' </summary>
        Public Overrides Sub SaveBlocks()
            _kpVarITD(VARS_SM1W.VAR_URT_TEMPERATURE).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_URT_TEMPERATURE))
            _kpVarITD(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY))
            _kpVarITD(VARS_SM1W.VAR_URT_DEWPOINT).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_URT_DEWPOINT))
        End Sub

        ''' <summary>
        ''' Looks up the three logged vars by ID and registers each both as a var and through its
        ''' driver interface, so these three vars must already exist in the collection.
        ''' </summary>
        Public Sub New(ByVal vars As CALRAVEL.Nodes.Vars.Vars)
            MyBase.New(vars)
            _kpVar.Add(VARS_SM1W.VAR_URT_TEMPERATURE, vars.ItemFromID(VARS_SM1W.VAR_URT_TEMPERATURE))
            _kpVarITD.Add(VARS_SM1W.VAR_URT_TEMPERATURE, _kpVar(VARS_SM1W.VAR_URT_TEMPERATURE))
            _kpVar.Add(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, vars.ItemFromID(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY))
            _kpVarITD.Add(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY, _kpVar(VARS_SM1W.VAR_URT_RELATIVE_HUMIDITY))
            _kpVar.Add(VARS_SM1W.VAR_URT_DEWPOINT, vars.ItemFromID(VARS_SM1W.VAR_URT_DEWPOINT))
            _kpVarITD.Add(VARS_SM1W.VAR_URT_DEWPOINT, _kpVar(VARS_SM1W.VAR_URT_DEWPOINT))
        End Sub
    End Class

End Class

End Namespace
