' Drives a wired weather-station device. It registers the station's vars, turns read requests into
' queued tasks, and answers those tasks by reading the device and publishing the values. A live
' read of any of the seven meteo vars goes through ReadOgniCò, which fetches all of them in one
' request, so ReadTasksAreLinked lets those tasks be treated as one. Datalogger requests go to
' ReadDatalogger. It pulls 11-byte records from the device EEPROM in capped chunks, turns each
' record into timed entries in a DataloggerData buffer, and saves that buffer after each chunk.
' The download position, the logging start time, the chunk cap, the reset threshold, the interval
' and the sync option are all read from or stored on the temperature var, for the whole station.
Imports CALRAVEL
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Simulate
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Vars.Datalogger
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Protocols
Imports CALRAVEL.Nodes.Drivers

Imports Peldedor
Imports Peldedor.Nivina
Imports Peldedor.ConvStr
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.Config
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Adranon
Imports Peldedor.Adranon.ValueTypes
Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Tasks

Imports StruttureDati.Datalogger

Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired

Namespace NodesSmart1Wired.DevicesSM1W
	''' <summary>
	''' Device SmartOne Meteo
	''' </summary>
	''' <remarks></remarks>
	Public Class DeviceSM1WMeteoDL : Inherits DeviceSM1W


		'*******************************************************************************************************
		'
		' Static Var
		' Protected Definitions
		'
		'*******************************************************************************************************

        Private Const _DEF_DataloggerSamplesToDownloadByNetRequest As Integer = 231

        ''' <summary>
        ''' Per-download buffer for the seven meteo vars. It is filled through AddEntry, written out
        ''' with SaveToFile and SaveBlocks, and rebuilt with BuildBlocks after each saved chunk.
        ''' ReadDatalogger creates a new one on every call.
        ''' </summary>
        Private Class DataloggerData : Inherits DLMultiBlocks(Of VARS_SM1W)
            ''' <summary>
            ''' Each meteo ID maps to its Var in _kpVar, and _kpVarITD gets the same entry taken
            ''' back out of _kpVar. Both views therefore point at the object that vars.ItemFromID
            ''' returned. Adding an ID twice would fail on the duplicate key.
            ''' </summary>
            Sub New(ByVal vars As CALRAVEL.Nodes.Vars.Vars)
                MyBase.New(vars)

                ' The seven IDs added here must match those used by BuildBlocks and SaveBlocks,
                ' because both look blocks and vars up by key.
                _kpVar.Add(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, vars.ItemFromID(VARS_SM1W.VAR_METEO_CSDX_PRESSURE))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, _kpVar(VARS_SM1W.VAR_METEO_CSDX_PRESSURE))
                _kpVar.Add(VARS_SM1W.VAR_METEO_TEMPERATURE, vars.ItemFromID(VARS_SM1W.VAR_METEO_TEMPERATURE))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_TEMPERATURE, _kpVar(VARS_SM1W.VAR_METEO_TEMPERATURE))
                _kpVar.Add(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, vars.ItemFromID(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, _kpVar(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY))
                _kpVar.Add(VARS_SM1W.VAR_METEO_DEWPOINT, vars.ItemFromID(VARS_SM1W.VAR_METEO_DEWPOINT))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_DEWPOINT, _kpVar(VARS_SM1W.VAR_METEO_DEWPOINT))
                _kpVar.Add(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, vars.ItemFromID(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, _kpVar(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN))
                _kpVar.Add(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, vars.ItemFromID(VARS_SM1W.VAR_METEO_OW_WIND_SPEED))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, _kpVar(VARS_SM1W.VAR_METEO_OW_WIND_SPEED))
                _kpVar.Add(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, vars.ItemFromID(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION))
                _kpVarITD.Add(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, _kpVar(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION))
            End Sub

            ''' <summary>
            ''' Starts a fresh set of blocks, one per meteo var, all sharing the same start time and
            ''' sample interval. Entries added later are stamped by the caller, so the start passed
            ''' here must match the first record's time.
            ''' </summary>
            Public Overrides Sub BuildBlocks(ByVal startDateTime As Date, ByVal interval As Double)
                ' Clearing first lets this run again after each saved chunk without hitting
                ' duplicate keys in _kpBl.
                _kpBl.Clear()

                _kpBl.Add(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_TEMPERATURE, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_DEWPOINT, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, New DLBlock(startDateTime, interval))
                _kpBl.Add(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, New DLBlock(startDateTime, interval))
            End Sub

            ''' <summary>
            ''' Hands each var's current block to that var's datalogger queue. The blocks stay in
            ''' _kpBl until the next BuildBlocks call replaces them, so calling this twice without
            ''' rebuilding would enqueue the same blocks again.
            ''' </summary>
            Public Overrides Sub SaveBlocks()
                _kpVarITD(VARS_SM1W.VAR_METEO_CSDX_PRESSURE).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_CSDX_PRESSURE))
                _kpVarITD(VARS_SM1W.VAR_METEO_TEMPERATURE).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_TEMPERATURE))
                _kpVarITD(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY))
                _kpVarITD(VARS_SM1W.VAR_METEO_DEWPOINT).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_DEWPOINT))
                _kpVarITD(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN))
                _kpVarITD(VARS_SM1W.VAR_METEO_OW_WIND_SPEED).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_OW_WIND_SPEED))
                _kpVarITD(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION).EnqueueDataLoggerBlock(_kpBl(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION))
            End Sub
        End Class

        '*******************************************************************************************************
        '
		'				PROTECTED  <- Task.Task - NetInterface.ReadTask derivate
		'
        ' used on Device.ExecTask... for Dependent Tasks
		'
        ' must be overridden both 
        '*******************************************************************************************************
        Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean

			'
			' Var Values can be read at one time
			' using ReadOgniCò()
			'
			Select Case task1.Command.Action
				' Two tasks are linked only when both are plain get or poll reads. Datalogger
				' reads and writes are never linked here.
				Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
					Select Case task2.Command.Action
						Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                            ' The generic EnumID is narrowed to this device's var enum so it can
                            ' be compared against the meteo IDs below.
                            Dim var1 As VARS_SM1W = task1.Command.Var.Address.EnumID
                            Dim var2 As VARS_SM1W = task2.Command.Var.Address.EnumID

                            ' Two reads of the same var are always linked, including the serial
                            ' number and firmware version, which otherwise stand alone.
                            If var1 = var2 Then Return True

                            ' Any two of the seven meteo vars are linked, because one ReadOgniCò
                            ' call fills all of them at once. Linking them lets a single device
                            ' request answer every pending meteo read.
                            Select Case var1
                                Case VARS_SM1W.VAR_METEO_TEMPERATURE, _
                                        VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, _
                                            VARS_SM1W.VAR_METEO_DEWPOINT, _
                                                VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, _
                                                    VARS_SM1W.VAR_METEO_OW_WIND_SPEED, _
                                                        VARS_SM1W.VAR_METEO_CSDX_PRESSURE, _
                                                            VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN
                                    ' The second var must also be in the same meteo set. A meteo
                                    ' read paired with the serial number, for example, falls
                                    ' through to Return False.
                                    Select Case var2
                                        Case VARS_SM1W.VAR_METEO_TEMPERATURE, _
                                                VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, _
                                                    VARS_SM1W.VAR_METEO_DEWPOINT, _
                                                        VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, _
                                                        VARS_SM1W.VAR_METEO_OW_WIND_SPEED, _
                                                        VARS_SM1W.VAR_METEO_CSDX_PRESSURE, _
                                                            VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN
                                            Return True
                                    End Select
                            End Select
					End Select
			End Select

			' Reached for every other combination, including differing actions and differing
			' non-meteo vars.
			Return False
        End Function


        '*******************************************************************************************************
		'
		'					PROTECTED Virtuals - NetInterface.ReadTask - WriteTask Overridables
		'
		'
		'*******************************************************************************************************
		Protected Overrides Function ReadVar(ByVal Var As Var, ByVal args As ArrayList) As TaskAsyncResult

			' Chooses per var ID whether a read becomes a queued device task.
			Select Case Var.Address.EnumID

				' These IDs are read from the device. A task for each is queued at normal
				' priority, and the asynchronous result is returned to the caller.
				Case VARS_SM1W.VAR_SERIAL_NUMBER, VARS_SM1W.VAR_FIRMWARE_VERSION, _
						VARS_SM1W.VAR_METEO_TEMPERATURE, VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, _
						VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, VARS_SM1W.VAR_METEO_OW_WIND_SPEED, _
						VARS_SM1W.VAR_METEO_CSDX_PRESSURE, _
						VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN

					' The driver comes from the device's parent's parent. The task carries this
					' device, the var and the caller's args, so NetRequest can later act on
					' cmd.Var.
					Dim task As New TaskSM1W(TASK_ACTION.TA_GET_VAR, Me._parent.Parent.Driver, Me, Var, args)
					Return Me.TaskAdd(task, TASK_PRIORITY.TASK_PRIORITY_NORMAL)

				' These IDs have no body in this Select. Control leaves it and reaches the Throw
				' below.
				Case VARS_SM1W.VAR_OLD_PROGRESSIVO, VARS_SM1W.VAR_PACCHETTI_RICEVUTI, VARS_SM1W.VAR_IS_FIRST_TIME, _
						VARS_SM1W.VAR_PACCHETTI_NON_CONSECUTIVI, _
						VARS_SM1W.VAR_METEO_DEWPOINT, _
						VARS_SM1W.VAR_DL_EEPROM_LASTADDR, VARS_SM1W.VAR_DL_EEPROM, VARS_SM1W.VAR_DL_RESET_EEPROM, _
						VARS_SM1W.VAR_INPUTBIT_1, VARS_SM1W.VAR_INPUTBIT_2, VARS_SM1W.VAR_INPUTBIT_3, _
                        VARS_SM1W.VAR_INPUTBIT_4, VARS_SM1W.VAR_INPUTBIT_5, VARS_SM1W.VAR_INPUTBIT_6, _
                        VARS_SM1W.VAR_INPUTBIT_7, VARS_SM1W.VAR_TEMPERATURE, _
						VARS_SM1W.VAR_RELE_1, VARS_SM1W.VAR_RELE_2, _
						VARS_SM1W.VAR_RELE_1_MONOSTABLE, VARS_SM1W.VAR_RELE_2_MONOSTABLE, _
						VARS_SM1W.VAR_RELE_1_MONOSTABLE_TIME, VARS_SM1W.VAR_RELE_2_MONOSTABLE_TIME, _
                        VARS_SM1W.VAR_DL_ROLLOVER, VARS_SM1W.VAR_DL_TIME, VARS_SM1W.VAR_DL_TRIGGERTIME, VARS_SM1W.VAR_DL_ROLLOVERCOUNT
					
			End Select

			' Every ID that does not return from the first Case ends here with an internal error.
			Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, _
					"ReadVar undefined Var")
		End Function

		''' <summary>
		''' Writes produce no task and return Nothing for every var.
		''' </summary>
		Protected Overrides Function WriteVar(ByVal Var As Var, ByVal args As ArrayList) As TaskAsyncResult
			' Not implemented
			Return Nothing
		End Function

		''' <summary>
		''' No device action is taken when a var changes.
		''' </summary>
		Protected Overrides Sub VarIsChanged(ByVal Var As Var, ByVal reason As VAR_CHANGED_REASON)

		End Sub

		'*******************************************************************************************************
		'
		' OVERRIDABLES 
		' FOR SPECIALIZATION OF
		' MyBase.NetRequest(ByVal rr As RequestAction)
		'
		'*******************************************************************************************************
		Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)

			' Runs a queued task against the device. The task's action selects either a single-var
			' read or a datalogger download, and results go back into vars through
			' SetVarValueByNetRequest.
			Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand = args.Command
			Dim var As VARS_SM1W

			Select Case cmd.Action

				' Get and poll are handled the same way: each reads the device now and publishes
				' the value.
				Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
					var = CType(cmd.Var.Address.EnumID, VARS_SM1W)
                    ' The trace records which var is being read before any device traffic, so a
                    ' failed read can be matched to its var.
                    NetTrace.Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading Var {0}", cmd.Var.Address.FullFriendlyAddress)

					Select Case var
						Case VARS_SM1W.VAR_FIRMWARE_VERSION

                            Dim strFirmware As String = String.Empty
                            ' ReadFirmware fills strFirmware by reference. The empty default is
                            ' what gets published if it leaves the string unchanged.
                            ReadFirmware(cmd, strFirmware)

                            SetVarValueByNetRequest(cmd.Var, strFirmware)

						Case VARS_SM1W.VAR_SERIAL_NUMBER

                            Dim strSerialNumber As String = String.Empty
                            ReadSerialNumber(cmd, strSerialNumber)

                            SetVarValueByNetRequest(cmd.Var, strSerialNumber)

						' A read of any single meteo var refreshes all of them from one device
						' request, which matches how ReadTasksAreLinked groups these tasks.
						Case VARS_SM1W.VAR_METEO_TEMPERATURE, VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, _
                                VARS_SM1W.VAR_METEO_DEWPOINT, _
                                    VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, VARS_SM1W.VAR_METEO_OW_WIND_SPEED, _
                                        VARS_SM1W.VAR_METEO_CSDX_PRESSURE, _
                                            VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN

                            ' Locals that receive ReadOgniCò's ByRef outputs.
                            Dim cmdTemperature, cmdRelativeHumidity, cmdDewPoint, _
                                cmdOwWindSpeed, _
                                cmdCSDXPressure, cmdLastRainFallen, cmdOwTemperature As Single
                            ' Wind direction is kept as a Byte because ReadOgniCò copies it
                            ' straight from one raw response byte instead of converting a float.
                            Dim cmdOwWindDirection As Byte

                            ' The argument order here must follow ReadOgniCò's parameter order:
                            ' pressure, temperature, humidity, dew point, rain, wind speed, wind
                            ' direction, then the extra temperature.
                            ReadOgniCò(cmd, cmdCSDXPressure, cmdTemperature, cmdRelativeHumidity, cmdDewPoint, cmdLastRainFallen, cmdOwWindSpeed, cmdOwWindDirection, cmdOwTemperature)

                            ' These are set by var ID, not through cmd.Var, so the var that
                            ' triggered the read is updated along with its siblings.
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_TEMPERATURE, cmdTemperature)
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, cmdOwWindDirection)
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, cmdRelativeHumidity)
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, cmdCSDXPressure)
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, cmdOwWindSpeed)
                            SetVarValueByNetRequest(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, cmdLastRainFallen)

						Case VARS_SM1W.VAR_DL_TIME

                            Dim dt As DateTime
                            Dim bias As Double
                            ' ReadDLTime also returns a bias, which is not used here. Only the
                            ' device date and time is published.
                            ReadDLTime(cmd, dt, bias)

                            SetVarValueByNetRequest(cmd.Var, dt)

						Case VARS_SM1W.VAR_DL_TRIGGERTIME

                            Dim seconds As Double
                            ' The trigger time is published in seconds as read from the device.
                            ReadDLTriggerTime(cmd, seconds)

                            SetVarValueByNetRequest(cmd.Var, seconds)

                        Case VARS_SM1W.VAR_DL_ROLLOVERCOUNT, VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                            Dim varDLEepromLastAddr As Var = _vars.ItemFromID(VARS_SM1W.VAR_DL_EEPROM_LASTADDR)
                            Dim varDLRolloverCount As Var = _vars.ItemFromID(VARS_SM1W.VAR_DL_ROLLOVERCOUNT)

                            Dim err As CALRAVELException = Nothing

						Case Else
							Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, _
									"undefined Var")
					End Select

				' Both datalogger actions run the full EEPROM download below. The trace is written
				' first so the var is logged even if the download throws.
				Case TASK_ACTION.TA_POLL_VAR_DL, TASK_ACTION.TA_GET_VAR_DL
                    NetTrace.Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, "Reading Datalogger Var {0}", cmd.Var.Address.FullFriendlyAddress)

                    ' May throw on cancellation, and can write trigger time, rollover and clock
                    ' back to the device.
                    ReadDatalogger(cmd)

				' Writes and every other action are rejected with an internal error.
				Case Else 'case  TASK_ACTION.TA_SET_VAR
					' TASK_ACTION.FIRMWARE_UPDATE
					' TASK_ACTION.REALTIME_CLOCK_UPDATE

					Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, _
							"undefined Action")
			End Select
		End Sub

        ''' <summary>
        ''' Downloads new datalogger records from the device EEPROM. It compares the device's last
        ''' written address with the address already read, which is stored on the temperature var.
        ''' It then reads the gap in chunks of at most SamplesToDownloadByNetRequest bytes, decodes
        ''' 11-byte records into timestamped entries, and saves and enqueues each chunk. Afterwards
        ''' it can push the configured interval, restart the EEPROM and correct the device clock.
        ''' </summary>
        Private Sub ReadDatalogger(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
            Dim tmpEEPROM() As Byte = Nothing

            Dim lastEEPROMAddr As Integer
            Dim deltaEEPROM As Integer
            Dim bytesCount As Integer
            ' The buffer binds to the existing vars, so saved blocks go straight into their
            ' datalogger queues.
            Dim DLData As New DataloggerData(_vars)
            Dim i As Integer

            'Must be initialized by GetSetting
            Dim eepromThresholdToResetDevice As Integer

            ' Never set to True in this method, so WriteDLRollover always receives False from
            ' here.
            Dim deviceFirstTime As Boolean = False
            Dim dataloggerIsLoggingInEeprom As Boolean
            Dim dataloggerTimeChanged As Boolean

            Dim prevDLStartLoggingDateTime As DateTime
            Dim DLStartLoggingDateTime As DateTime

            Dim prevEEPROMReaded As Integer

            Dim samplesToDownloadPerTime As Integer
            Dim trgTime As Double
            Dim lastEEPROMAddrEx As Short

            ' leggo da chi leggere i dati 
            ' nei prossimi step 
            ' e se devo resettare l'eprom prima di iniziare a leggere 
            ' dopo il return

            With DLData.VarITD(VARS_SM1W.VAR_METEO_TEMPERATURE)
                ' The resume point and the start time of the last download are stored only on the
                ' temperature var. They stand for the whole station.
                prevEEPROMReaded = .DLlastEEPROMReadedEx
                prevDLStartLoggingDateTime = .DLlastStartDateTimeReaded
            End With
            With DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE).Datalogger
                ' The chunk cap and reset threshold are also taken from the temperature var. Only
                ' that var gets its threshold from settings in CreateVars.
                samplesToDownloadPerTime = .SamplesToDownloadByNetRequest
                eepromThresholdToResetDevice = .EepromMemoryThresholdToResetDevice
            End With

            'se è ricominciato il conteggio

            ReadDLTriggerTime(cmd, trgTime)
            ' The cancel event is polled without waiting after every device call. Cancelling
            ' before any record is read ends the request with an internal error.
            If cmd.Cancel.WaitOne(0, False) Then Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL)

            ' lastEEPROMAddr is the device's current write address. The download must stop there.
            ReadEEPROMLastAddress(cmd, lastEEPROMAddr, lastEEPROMAddrEx)
            If cmd.Cancel.WaitOne(0, False) Then Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL)

            ReadDLStartLoggingDate(cmd, DLStartLoggingDateTime)
            If cmd.Cancel.WaitOne(0, False) Then Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL)

            ' An unchanged logging start time means the device is still filling the same log, so
            ' reading can resume from the stored address unless that address is unusable.
            If DLStartLoggingDateTime = prevDLStartLoggingDateTime Then
                If prevEEPROMReaded <= 0 Then
                    ' A stored address of zero or less, which is what the sync step at the end
                    ' leaves behind, restarts reading at address 6.
                    prevEEPROMReaded = 6
                ElseIf lastEEPROMAddr < prevEEPROMReaded Then
                    ' When the device's write address is below the stored one, the log has been
                    ' restarted without a new start time, so reading starts again at 6.
                    prevEEPROMReaded = 6
                End If
            Else
                prevDLStartLoggingDateTime = DLStartLoggingDateTime
                ' A new logging start time means a new log. The restart address 6 and the new
                ' start time are stored at once, so an interrupted download later resumes against
                ' this log.
                prevEEPROMReaded = 6
                With DLData.VarITD(VARS_SM1W.VAR_METEO_TEMPERATURE)
                    .DLlastEEPROMReadedEx = prevEEPROMReaded
                    .DLlastStartDateTimeReaded = prevDLStartLoggingDateTime
                End With
            End If

            ' Byte span still to read. It is zero or negative when nothing new has been logged,
            ' and then the download is skipped.
            deltaEEPROM = lastEEPROMAddr - prevEEPROMReaded


            If deltaEEPROM > 0 Then

                ' Caps the first chunk. The same cap is applied again inside the loop, where the
                ' real read size is computed.
                If deltaEEPROM > samplesToDownloadPerTime Then deltaEEPROM = samplesToDownloadPerTime

                ' The first unread record's time is derived from its position. Example:
                ' prevEEPROMReaded 39 and trgTime 600 give (39-6)/11 = 3 records, so dt is the
                ' start plus 1800 s. The division is floating point, so an offset that is not a
                ' whole number of records gives a fractional record count.
                Dim dt As DateTime = DLStartLoggingDateTime.AddSeconds(trgTime * ((prevEEPROMReaded - 6) / 11))

                ' Blocks start at the first unread record's time, so the entries added below line
                ' up with them.
                DLData.BuildBlocks(dt, trgTime)

                ' Ends when the read position reaches the write address. Because that address is
                ' re-read on each pass, records the device writes during the download are also
                ' fetched.
                Do Until lastEEPROMAddr = prevEEPROMReaded

                    ' Refreshes the device's write address before each chunk.
                    ReadEEPROMLastAddress(cmd, lastEEPROMAddr, lastEEPROMAddrEx)
                    If cmd.Cancel.WaitOne(0, False) Then Exit Do

                    ' Example: prevEEPROMReaded 6, lastEEPROMAddr 500 and a cap of 231 give a
                    ' 231-byte chunk. That is 21 records of 11 bytes.
                    deltaEEPROM = lastEEPROMAddr - prevEEPROMReaded
                    If deltaEEPROM > samplesToDownloadPerTime Then deltaEEPROM = samplesToDownloadPerTime
                    ' leggo dall'eeprom
                    ReadEEPROM(cmd, prevEEPROMReaded, deltaEEPROM, tmpEEPROM)
                    ' On cancel after a read, the chunk just read is dropped. Saved progress
                    ' remains at the last completed chunk.
                    If cmd.Cancel.WaitOne(0, False) Then Exit Do

                    ' The last index at which a full 11-byte record starts. A 231-byte read gives
                    ' 220, so i takes 0, 11, … 220, which is 21 records. Reads shorter than 11
                    ' bytes give a negative value, and no record is decoded.
                    bytesCount = tmpEEPROM.Length - 11

                    ' Each pass decodes one record. Trailing bytes that do not complete a record
                    ' are skipped.
                    For i = 0 To bytesCount Step 11

                        ' Byte 0 of a record is the wind direction, stored as is.
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, dt, tmpEEPROM(i))
                        ' Temperature, humidity and wind speed each use two bytes. They are passed
                        ' to UnpackValue with the higher offset first.
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_TEMPERATURE, dt, CommonSM1W.Value.UnpackValue(tmpEEPROM(i + 2), tmpEEPROM(i + 1)))
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, dt, CommonSM1W.Value.UnpackValue(tmpEEPROM(i + 4), tmpEEPROM(i + 3)))
                        ' Pressure is a two-byte value with the higher offset as the high byte,
                        ' divided by 10. Bytes 39 and 16 give 39*256+16 = 10000, which becomes
                        ' 1000.
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, dt, ((tmpEEPROM(i + 6) * 256 + tmpEEPROM(i + 5)) / 10))
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, dt, CommonSM1W.Value.UnpackValue(tmpEEPROM(i + 8), tmpEEPROM(i + 7)))
                        ' Rain uses the same two-byte layout, scaled by 0.512. High byte 0 and low
                        ' byte 10 give 5.12.
                        DLData.AddEntry(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, dt, ((tmpEEPROM(i + 10) * 256 + tmpEEPROM(i + 9)) * 0.512))

                        ' Each record is one trigger interval after the previous one. This keeps
                        ' the timestamps consistent with the position formula used for the first
                        ' record.
                        dt = dt.AddSeconds(trgTime)
                    Next

                    ' Advances by the requested span rather than by the bytes actually decoded.
                    prevEEPROMReaded += deltaEEPROM

                    ' Chunks that yielded at least one record are saved. Otherwise the blocks are
                    ' kept and filled further on the next pass.
                    If bytesCount >= 0 Then

                        ' Each meteo var's block is written to a file named with the current tick
                        ' count and the var name, before being enqueued.
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, Now.Ticks & " VAR_METEO_OW_WIND_DIRECTION")
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_TEMPERATURE, Now.Ticks & " VAR_METEO_TEMPERATURE")
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY, Now.Ticks & " VAR_METEO_RELATIVE_HUMIDITY")
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_CSDX_PRESSURE, Now.Ticks & " VAR_METEO_CSDX_PRESSURE")
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_OW_WIND_SPEED, Now.Ticks & " VAR_METEO_OW_WIND_SPEED")
                        DLData.SaveToFile(VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN, Now.Ticks & " VAR_METEO_LAST_RAIN_FALLEN")
                        ' Enqueues every block into its var's datalogger queue.
                        DLData.SaveBlocks()

                        ' Stores progress only after the chunk is saved, so a later failure
                        ' resumes after the last saved chunk instead of skipping unsaved records.
                        DLData.VarITD(VARS_SM1W.VAR_METEO_TEMPERATURE).DLlastEEPROMReadedEx = prevEEPROMReaded
                        ' New empty blocks start at the next record's time, because dt has already
                        ' been advanced past the saved records.
                        DLData.BuildBlocks(dt, trgTime)
                    End If

                    ' Cancel is checked again between chunks. Saved chunks and their stored
                    ' progress remain.
                    If cmd.Cancel.WaitOne(0, False) Then Exit Do
                Loop
            End If

            ' A download cancelled at any point ends with an internal error here, after any chunks
            ' already saved.
            If cmd.Cancel.WaitOne(0, False) Then Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL)

            ' Re-sets the temperature var to its own current Value through
            ' SetVarValueByNetRequest, the same path NetRequest uses to publish its results.
            SetVarValueByNetRequest(DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE), DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE).Value)
            ' True when the device's trigger time differs from the interval configured on the
            ' temperature var.
            dataloggerTimeChanged = Not (trgTime = DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE).Interval)
            ' True when the device has written at or beyond the configured threshold address.
            dataloggerIsLoggingInEeprom = lastEEPROMAddr >= eepromThresholdToResetDevice

            ' The device is only written to when the temperature var's datalogger asks for syncing
            ' after a download. Otherwise the flags above have no effect.
            If (dataloggerTimeChanged _
                    Or dataloggerIsLoggingInEeprom) _
                AndAlso DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE).Datalogger.SyncDeviceWithPCAfterDownload Then


                Dim dtCmdDevice As DateTime
                Dim bias As Double

                ' The device clock is read before any write so it can be compared with the PC
                ' clock below.
                ReadDLTime(cmd, dtCmdDevice, bias)

                Dim dtRif As DateTime = DateTime.Now

                ' Allows one minute of drift either way around the PC time taken once as dtRif.
                Dim prevPCTime As DateTime = dtRif.Subtract(New TimeSpan(0, 1, 0))
                Dim nextPCTime As DateTime = dtRif.Add(New TimeSpan(0, 1, 0))


                If dataloggerTimeChanged Then
                    NetTrace.Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, cmd.ToString() & " Datalogger Update Trigger")
                    ' A changed interval takes priority over the EEPROM threshold. The rollover is
                    ' written before the new trigger time.
                    WriteDLRollover(deviceFirstTime, cmd)
                    ' The configured interval replaces the device's trigger time.
                    ' WriteDLTriggerTime throws when it is zero or not a whole number of minutes.
                    trgTime = DLData.Var(VARS_SM1W.VAR_METEO_TEMPERATURE).Interval
                    WriteDLTriggerTime(trgTime, cmd)

                ElseIf dataloggerIsLoggingInEeprom Then
                    NetTrace.Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, cmd.ToString() & " Datalogger Reset Eeprom")
                    ' Used only when the interval already matches but the EEPROM has reached the
                    ' threshold.
                    RestartEeprom(cmd)
                End If


                ' Example: with the PC at 10:00:00, a device at 10:02:30 is past 10:01:00 and is
                ' reset to PC time, while one at 10:00:40 is left alone.
                If dtCmdDevice < prevPCTime _
                        Or dtCmdDevice > nextPCTime Then
                    NetTrace.Tracer.Trace(t.SM1WTaskEx, TraceLevel.Info, cmd.ToString() & " Datalogger Update DateTime {0} to now {1}", dtCmdDevice, dtRif)
                    WriteDLTime(dtRif, cmd)
                End If

                ' Zero is stored so the next download with the same start time takes the
                ' prevEEPROMReaded <= 0 branch and restarts at address 6.
                prevEEPROMReaded = 0
                DLData.VarITD(VARS_SM1W.VAR_METEO_TEMPERATURE).DLlastEEPROMReadedEx = prevEEPROMReaded
            End If
        End Sub

        ' Read Variabili Meteo
        Private Sub ReadOgniCò(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef CSDXPressure As Single, _
            ByRef shtTemperature As Single, ByRef shtRelativeHumidity As Single, ByRef shtDewPoint As Single, _
            ByRef rainFallen As Single, ByRef owWindSpeed As Single, ByRef owWindDirection As Byte, _
            ByRef owTemperature As Single)

            ' Reads every live meteo value with one request keyed by the wind-direction var and
            ' splits the reply. The reply needs at least 25 bytes: six 4-byte device floats at
            ' offsets 0, 4, 8, 12, 16 and 20, then one wind-direction byte at 24. A shorter reply
            ' raises an index error.
            Dim results() As Byte
            Dim tmpTemperature(3), tmpRelativeHumidity(3), tmpCSDXPressure(3), tmpOWWindSpeed(3), tmpOWTemperature(3), tmpRainFallen(3) As Byte

            ' The raw reply is expected as a Byte array in the command's first return argument.
            SimpleReadRequest(VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION, cmd)
            results = CType(cmd.RtnArgs(0), Byte())

            Dim i As Integer
            ' Copies each 4-byte float into its own array, in the order temperature, humidity,
            ' pressure, wind speed, extra temperature, rain.
            For i = 0 To 3
                tmpTemperature(i) = results(i)
                tmpRelativeHumidity(i) = results(i + 4)

                tmpCSDXPressure(i) = results(i + 8)
                tmpOWWindSpeed(i) = results(i + 12)
                tmpOWTemperature(i) = results(i + 16)
                tmpRainFallen(i) = results(i + 20)
            Next

            ' Wind direction is the single byte after the six floats.
            owWindDirection = results(24)

            With CommonSM1W.Value
                shtTemperature = .PicFloattoPC(tmpTemperature)
                shtRelativeHumidity = .PicFloattoPC(tmpRelativeHumidity)
                ' Dew point is not read from the device. It is computed from humidity and
                ' temperature, so both must be converted first.
                shtDewPoint = .DewPointOf(shtRelativeHumidity, shtTemperature)
                CSDXPressure = .PicFloattoPC(tmpCSDXPressure)
                owWindSpeed = .PicFloattoPC(tmpOWWindSpeed)
                owTemperature = .PicFloattoPC(tmpOWTemperature)
                rainFallen = .PicFloattoPC(tmpRainFallen)
            End With
        End Sub

        ''' <summary>
        ''' Sends the datalogger trigger interval to the device as three bytes: seconds, minutes,
        ''' hours. The command's Args are overwritten with the write address and that value, and the
        ''' trigger-time var's protocol settings are applied before the driver request.
        ''' </summary>
        Protected Overrides Sub WriteDLTriggerTime(ByVal secs As Double, ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
            Dim args As New TaskCommandEventArgs(cmd)
            Dim addr() As Byte = WriteCommands(VARS_SM1W.VAR_DL_TRIGGERTIME)
            Dim value() As Byte

            ' Intervals must be a non-zero whole number of minutes. 90 s fails because 90 Mod 60
            ' is 30, while 600 s passes.
            If secs Mod 60 > 0 OrElse secs = 0 Then Throw New CALRAVELException(CALRAVEL_ERR.ERR_INTERNAL, _
                    "Interval")

            ' Only the seconds, minutes and hours components go into the payload. 5400 s is sent
            ' as {0, 30, 1}. The Days component is read but not part of the payload.
            Dim ts As New TimeSpanEx(secs)
            Dim tsDays As Long = ts.TimeSpan.Days
            Dim tsHours As Integer = ts.TimeSpan.Hours
            Dim tsMinutes As Integer = ts.TimeSpan.Minutes
            Dim tsSeconds As Integer = ts.TimeSpan.Seconds

            value = New Byte() {CByte(tsSeconds), CByte(tsMinutes), CByte(tsHours)}

            ' Replaces any earlier arguments on the shared command with the write address and the
            ' value.
            With cmd.Args
                .Clear()
                .Add(addr)
                .Add(value)
            End With

            ' The request uses the trigger-time var's protocol settings, whatever var the command
            ' was created for.
            cmd.ProtocolConfig = _vars.ItemFromID(VARS_SM1W.VAR_DL_TRIGGERTIME).ProtocolConfig
            cmd.DriverRequest(args)
        End Sub

		Private Sub SimAnalizeDataResult(ByVal Var As Var, ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
            ' Not Implemented
		End Sub

		'*******************************************************************************************************
		'
		' DEVICE INTERFACE
		'
		'*******************************************************************************************************
		Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
			Get
				' Each Get builds and initialises a new window bound to this device. Callers that
				' need one window should keep the instance.
				Dim w As CALRAVEL.Nodes.Devices.iDeviceWindow = New fSM1WMeteo
				w.Init(Me)
				Return w
			End Get
		End Property

		''' <summary>
		''' Registers this device's vars, with real Var objects for a live device and SimVarAnalog
		''' objects when simulating. In both branches, static vars are added first without
		''' datalogger support, then the seven meteo vars with it. The same TheVarAddress and
		''' varConfig objects are reused, changing ID, EnumID and the datalogger flag between vars.
		''' </summary>
		Protected Overrides Sub CreateVars(ByVal TheVarAddress As VarAddress)
            Dim varConfig As New VarConfig

            Dim def_shortOperation, def_longOperation As ProtocolConfig


            ' Protocol defaults come from the driver two levels up. Short operations suit single
            ' values and long operations suit bulk reads.
            With Parent.Parent.Driver
                def_shortOperation = .DefaultShortOperation()
                def_longOperation = .DefaultLongOperation()
            End With


            ' Real Device
            If Not TheVarAddress.NetConfig.Simulating Then
                Dim var As Var

                ' Only Static Var
                varConfig.DataloggerSupported = False
                ' The address carries varConfig into each _vars.Add call that follows.
                TheVarAddress.VarConfig = varConfig

                ' ID and EnumID must be set together before each Add. The var is looked up by
                ' EnumID elsewhere through ItemFromID.
                TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TIME
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TRIGGERTIME
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVER
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                ' The rollover var starts as False once it is added.
                SetVarValueByNetRequest(var, False)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_shortOperation)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM
                var = _vars.Add(Me, TheVarAddress)
                ' The EEPROM var uses the long-operation settings, unlike the other static vars.
                var.ProtocolConfig.GetValuesFrom(def_longOperation)

                ' Static and Dynamic Var
                varConfig.DataloggerSupported = True
                ' Datalogger support is switched on for the meteo vars that follow.
                TheVarAddress.VarConfig = varConfig
                TheVarAddress.ID = VARS_SM1W.VAR_METEO_TEMPERATURE.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_TEMPERATURE
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)

                ' The threshold key is built from the temperature var's full address, so each
                ' device keeps its own setting.
                Dim key As String = var.Address.FullAddress & "/RW/eepromMemoryThresholdToResetDevice"
                Dim settings As iSettings = _parent.Parent.Settings

                Dim eepromThresholdToResetDevice As Integer
                ' Falls back to the default threshold when the setting is missing.
                settings.GetSetting(key, _DEF_DL_EEPROM_MEMORY_THRESHOLD, eepromThresholdToResetDevice)
                ' Writing the value back makes the key exist in settings after the first run.
                settings.PutSetting(key, eepromThresholdToResetDevice)

                ' Only the temperature var gets the threshold from settings. ReadDatalogger reads
                ' both the threshold and the chunk cap from this var.
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = eepromThresholdToResetDevice
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    ' The other meteo vars get the default threshold, not the value from settings.
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_DEWPOINT.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_DEWPOINT
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_OW_WIND_SPEED.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_OW_WIND_SPEED
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_CSDX_PRESSURE.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_CSDX_PRESSURE
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(def_longOperation)
                With var.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

            Else
                '--------------------------------------------------------------------------------
                '	 Simulated Device
                '--------------------------------------------------------------------------------

                ' Only Static Var
                varConfig.DataloggerSupported = False
                ' The simulated branch mirrors the real one with SimVarAnalog objects. Here every
                ' var, the EEPROM and meteo vars included, uses the short-operation settings.
                TheVarAddress.VarConfig = varConfig

                '------------------------------------------------

                Dim simVar As SimVarAnalog

                TheVarAddress.ID = VARS_SM1W.VAR_SERIAL_NUMBER.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_SERIAL_NUMBER
                ' Each simulated var is created first and added to _vars afterwards, instead of
                ' letting _vars.Add create it.
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                TheVarAddress.ID = VARS_SM1W.VAR_FIRMWARE_VERSION.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_FIRMWARE_VERSION
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_TIME.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TIME
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_TRIGGERTIME.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_TRIGGERTIME
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVER.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVER
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                SetVarValueByNetRequest(simVar, False)

                TheVarAddress.ID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_ROLLOVERCOUNT
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM_LASTADDR
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                TheVarAddress.ID = VARS_SM1W.VAR_DL_EEPROM.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_DL_EEPROM
                simVar = New SimVarAnalog(Me, TheVarAddress)
                ' Unlike the real branch, the simulated EEPROM var uses short-operation settings.
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)

                ' Static and Dynamic Var
                varConfig.DataloggerSupported = True
                TheVarAddress.VarConfig = varConfig
                TheVarAddress.ID = VARS_SM1W.VAR_METEO_TEMPERATURE.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_TEMPERATURE
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)

                ' The simulated threshold is kept under its own key, separate from the real
                ' device's setting.
                Dim key As String = simVar.Address.FullAddress & "/Simulate/RW/eepromMemoryThresholdToResetDevice"

                Dim settings As iSettings = _parent.Parent.Settings
                Dim eepromThresholdToResetDevice As Integer
                ' Same read-then-write-back as in the real branch, so the key exists after the
                ' first run.
                settings.GetSetting(key, _DEF_DL_EEPROM_MEMORY_THRESHOLD, eepromThresholdToResetDevice)
                settings.PutSetting(key, eepromThresholdToResetDevice)

                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = eepromThresholdToResetDevice
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_RELATIVE_HUMIDITY
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_DEWPOINT.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_DEWPOINT
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_OW_WIND_DIRECTION
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_OW_WIND_SPEED.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_OW_WIND_SPEED
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_CSDX_PRESSURE.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_CSDX_PRESSURE
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

                TheVarAddress.ID = VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN.ToString()
                TheVarAddress.EnumID = VARS_SM1W.VAR_METEO_LAST_RAIN_FALLEN
                simVar = New SimVarAnalog(Me, TheVarAddress)
                simVar.ProtocolConfig.GetValuesFrom(def_shortOperation)
                _vars.Add(simVar)
                With simVar.Datalogger
                    .SamplesToDownloadByNetRequest = _DEF_DataloggerSamplesToDownloadByNetRequest
                    .EepromMemoryThresholdToResetDevice = _DEF_DL_EEPROM_MEMORY_THRESHOLD
                End With

            End If
        End Sub

		''' <summary>
		''' Sets the device type, model and origin, then runs the base initialisation and names the
		''' device after its address.
		''' </summary>
		Public Overrides Sub Init(ByVal TheParent As _
				CALRAVEL.Nodes.Devices.Devices, _
				ByVal TheVarAddress As VarAddress)

			' These fields are set before MyBase.InitBase, so they are already in place when it
			' runs.
			_deviceType = CALRAVEL.Nodes.Devices.DEVICE_TYPE.DEVICE_TYPE_ANALOG
			_deviceModel = EnumsEx.Value.EnumItemToString(DEVICE_MODEL_SM1W.DM_METEODL)
			_enumDeviceModel = DEVICE_MODEL_SM1W.DM_METEODL
			_deviceOrigin = EnumsEx.Value.EnumItemToString(DEVICE_ORIGIN_SM1W.DO_FIELD)

			' Base initialisation receives the parent collection and the address.
			MyBase.InitBase(TheParent, TheVarAddress)
            ' The name is set after base initialisation and includes the address's friendly form.
            Me.Name = "Smart1 Wired Meteo Station " & TheVarAddress.FullFriendlyAddress

		End Sub

		'*******************************************************************************************************
		'
		' DEVICE INTERFACE
		'
		'*******************************************************************************************************
		Protected Overrides Sub Terminate()

		End Sub
	End Class
End Namespace
