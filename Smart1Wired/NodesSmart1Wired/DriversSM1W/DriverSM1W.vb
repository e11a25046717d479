Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Tasks
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.NetTrace

Namespace NodesSmart1Wired.DriversSM1W
Public Class DriverSM1W
	Inherits CALRAVEL.Nodes.Drivers.Driver
	'Caratteri speciali
	Dim STX As Byte = &H1D
	Dim ETX As Byte = &H3
	''' <summary>
	''' A reply is accepted only when its two command bytes arrive as 0 and then &amp;HC8, in the
	''' order these two bytes are sent.
	''' </summary>
	Private ACK() As Byte = {0, &HC8}
	Private NAK() As Byte = {0, &HC9}
	Private _serial As IO.Ports.SerialPort
	Private _tmrBetweenRequests As New Peldedor.Calcara.Threading.Timers.TimerTimeout

	Private _connected As Boolean = False
	Private _portInitialized As Boolean = False

#Region "Connessione e disconnessione"
	''' <summary>
	''' Richiede la connessione alla rete
	''' </summary>
	Public Overrides Function Connect() As Boolean
		Try
			' When simulating, no port is opened; the flags are set so the rest of the driver sees
			' a working connection.
			If Config.Simulating Then
				_portInitialized = True
				_connected = True
				_netWorking = False
				Return True
			End If
			' The port is closed first because a SerialPort cannot change its PortName while open.
			If _serial.IsOpen Then _serial.Close()
			'_portInitialized può essere false se, ad esempio, in precedenza si inizializzò correttamente la porta e poi ci fu una caduta
			'della linea.
			If Not _portInitialized Then
				' The port name is reread from the configuration only after Disconnect has cleared
				' _portInitialized.
				_serial.PortName = _config.Port.Address
				_portInitialized = True
			End If
			_serial.Open()
			_connected = True
			_netWorking = False
			Tracer.Trace(t.SM1WDriverEx, TraceLevel.Info, "Driver Connected")
			Return True
		Catch ex As Exception
			_errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
			_errDescr = ex.Message
			Tracer.Trace(t.SM1WDriverEx, TraceLevel.Error, ex.Message)
			' Disconnect resets the flags, so the next Connect reads the port name again.
			Me.Disconnect()
			Return False
		End Try
	End Function

	''' <summary>
	''' Richiede la disconnessione alla rete.
	''' </summary>
	Public Overrides Sub Disconnect()
		Try
			If _serial.IsOpen Then _serial.Close()
			Tracer.Trace(t.SM1WDriverEx, TraceLevel.Info, "Disconnected")
		Catch ex As Exception
			_errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
			_errDescr = ex.Message
		Finally
			' The flags are cleared even when Close throws.
			_portInitialized = False
			_netWorking = False
			_connected = False
		End Try
	End Sub
#End Region

#Region "Inizializzazione e terminazione"
	Public Overrides Sub Init(ByVal TheParent As Node, ByVal TheNetConfig As NetConfig)
		MyBase.InitBase(TheParent, TheNetConfig)

		_serial = New System.IO.Ports.SerialPort
		_serial.PortName = TheNetConfig.Port.Address
		_serial.BaudRate = 9600

		_serial.Parity = IO.Ports.Parity.None
		_serial.DataBits = 8
		_serial.StopBits = System.IO.Ports.StopBits.One
		_serial.Handshake = System.IO.Ports.Handshake.None
		' NetRequest replaces this with the read timeout of each operation.
		_serial.ReadTimeout = 1000

		With _defaultShortOperation.Timeouts
			.ReadTimeoutMsecs = 1000
			' Retry counts retries, not attempts: 3 gives up to 4 calls to PicCommand, 10 gives up
			' to 11.
			.Retry = 3
			.WriteCompleteMsecs = 0
			.BetweenRequestsMsecs = 1000
		End With
		'Imposta i parametri del protocollo per la connessione
		With _defaultLongOperation.Timeouts
			.ReadTimeoutMsecs = 1000
			.Retry = 10
			.WriteCompleteMsecs = 0
			.BetweenRequestsMsecs = 1000
		End With
		' A 1 ms start lets the first request pass the wait in NetRequest almost at once.
		_tmrBetweenRequests.Start(1)
	End Sub

	Protected Overrides Sub Terminate()
		Disconnect()
	End Sub
#End Region

#Region "Rete"

	Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
		Dim deviceAddress As Byte
		Dim oTC As CALRAVEL.Nodes.Tasks.TaskCommand = Nothing
		Dim oCmd(1) As Byte
		Dim iTries As Integer = 0
		Dim oData() As Byte = Nothing

		' When simulating, RtnArgs is left as it was.
		If _config.Simulating Then Return

		oTC = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)
		oTC.RtnArgs.Clear()

		Dim oVar As VarAddress = oTC.Var.Address
		' CByte throws for a device address outside 0 to 255.
		deviceAddress = CByte(oVar.DeviceAddress)
		Dim oProtocol As CALRAVEL.Nodes.Drivers.ProtocolConfigTimeouts = oTC.ProtocolConfig.Timeouts

		_serial.ReadTimeout = oProtocol.ReadTimeoutMsecs

		'Eventuali argomenti del protocollo
		oCmd = CType(oTC.Args(0), Byte())
		'Eventuali dati da scrivere
		Dim oArgs() As Byte = Nothing
		If oTC.Args.Count > 1 Then oArgs = CType(oTC.Args(1), Byte())

		' The timer is restarted only after a successful reply, so the pause counts from the last
		' success and failed attempts do not restart it.
		While Not _tmrBetweenRequests.Timeout
			Threading.Thread.Sleep(1)
		End While

		Tracer.Trace(t.SM1WDriverEx, TraceLevel.Info, "Driver Request var {0}", oTC.Var.Address.FullFriendlyAddress)
		'****CICLO DEL RITENTO inizo
		While True
			'Chiamata alla procedura di comunicazione dati dalla porta seriale
			Me._errNumber = Me.PicCommand(oProtocol, deviceAddress, oCmd, oArgs, oData)

			' PicCommand reports failures as return codes, so only a zero code leaves the loop.
			If Me._errNumber = CALRAVEL_ERR.ERR_SUCCESS Then Exit While

			iTries = iTries + 1
			If iTries > oProtocol.Retry Then
				_errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
				_errDescr = CALRAVELException.ErrCodeMessage(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
				Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
			End If

			' Cancellation is checked only between failed attempts, never before the first one.
			If oTC.Cancel.WaitOne(0, False) Then
				_errNumber = CALRAVEL_ERR.ERR_TASK_CANCELED
				_errDescr = CALRAVELException.ErrCodeMessage(CALRAVEL_ERR.ERR_TASK_CANCELED)
				Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL_ERR.ERR_TASK_CANCELED)
			End If
		End While


		' oData stays Nothing when the reply carries no data bytes.
		oTC.RtnArgs.Add(oData)
		_tmrBetweenRequests.Start(oProtocol.BetweenRequestsMsecs)

	End Sub

	''' <summary>
	''' Sends one framed command and reads the reply. The frame is STX, N, address, N inner bytes,
	''' outer BCC, ETX. The inner bytes are length, command(1), command(0), data and inner BCC, so N
	''' = data length + 4. With 2 data bytes, N = 6 and the frame is 11 bytes.
	''' </summary>
	Public Function PicCommand(ByVal tm As CALRAVEL.Nodes.Drivers.ProtocolConfigTimeouts, ByVal address As Integer, ByRef command() As Byte, ByRef data() As Byte, ByRef ReceivedData() As Byte) As CALRAVEL.Exceptions.CALRAVEL_ERR
		Dim iPos As Integer
		Dim buffer(255) As Byte
		Dim iDataLength As Short
		Dim bOk As Boolean, mybffr2() As Byte, trasm() As Byte, innerLength As Byte, bccReceived As Byte, bccTheor As Byte
		Dim iL As Integer

		_errNumber = CALRAVEL_ERR.ERR_INTERNAL
		_errDescr = String.Empty

		Try

			Me._serial.RtsEnable = True

			If data Is Nothing Then
				iDataLength = 0
			Else
				' More than 251 data bytes make N overflow a byte, and the OverflowException ends
				' as CALRAVEL_E_PORT_IO_ERROR.
				iDataLength = CByte(data.Length)
			End If

			ReDim trasm(2 + 1 + iDataLength)
			'Prepara la stringa trasmessa
			'----------------------------
			' 1 byte lunghezza totale del comando eccetto STX, address,lung e bcc
			' 1 byte comando > 128 . 1 byte comando < 128
			' ? byte dati
			' 1 byte controllo bcc
			'----------------------------
			trasm(0) = CByte(iDataLength)
			trasm(1) = command(1)
			trasm(2) = command(0)

			For iL = 0 To iDataLength - 1
				trasm(3 + iL) = data(iL)
			Next
			' The inner BCC is the XOR of the length, the two command bytes and the data.
			trasm(3 + iDataLength) = bcc(trasm, 0, 2 + iDataLength)
			'-----------------------------------------------
			ReDim mybffr2(trasm.Length + 4)
			'-----------------------------------------------
			mybffr2(0) = STX
			mybffr2(1) = CByte(trasm.Length)
			mybffr2(2) = CByte(address)
			'Copia la stringa precedentemente preparata nel buffer da trasmettere
			For iL = 0 To trasm.Length - 1
				mybffr2(3 + iL) = trasm(iL)
			Next
			'calcola e aggiunge il checksum
			mybffr2(trasm.Length + 3) = bcc(mybffr2, 1, trasm.Length + 2)
			mybffr2(trasm.Length + 4) = ETX

			' Stale input is dropped so the reply is read from its STX.
			Me._serial.DiscardInBuffer()
			Threading.Thread.Sleep(1)
			Me._serial.Write(mybffr2, 0, mybffr2.Length)


			bOk = False

			'Tempo per la trasmissione dei dati
			Threading.Thread.Sleep(tm.WriteCompleteMsecs)
			'passiamo in ricezione
			Me._serial.RtsEnable = False
			'Waits for serial communication complete
			'----------------------------------
			iPos = 0
			Do
				Try
					'Read bytes between
					buffer(iPos) = CByte(Me._serial.ReadByte)
					iPos = iPos + 1

					If iPos > 0 Then
						' A reply is complete at 5 + N bytes: STX, N, address, BCC and ETX plus
						' the N inner bytes.
						If iPos = (5 + buffer(1)) Then bOk = True
					End If

				Catch ex As Exception
					If TypeOf ex Is TimeoutException Then
						' A timeout ends the read successfully only if the frame is already
						' complete; a partial frame is returned as a failure that NetRequest
						' retries.
						If iPos > 0 AndAlso iPos = (5 + buffer(1)) Then
							bOk = True
						Else
							_errDescr = "Errore di timeout"
							Return CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
						End If
					Else
						' Any other failure, a closed port or an I/O error, would throw again on
						' every read; it goes to the outer handler.
						Throw
					End If

				End Try
			Loop While Not bOk
			'********************************************

			'Waits for serial communication complete
			'----------------------------------------
			If buffer(0) <> STX Then
				_errDescr = "Errore di ricezione"
				Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
			End If
			If buffer(iPos - 1) <> ETX Then
				_errDescr = "Errore di ricezione"
				Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
			End If

			'Decofifica la stringa ricevuta se tutto č ok
			'------------------------------------------------------------
			'analizza la risposta
			innerLength = buffer(1)
			bccReceived = CByte(0)
			' The received outer BCC sits at index N + 3.
			bccReceived = buffer(innerLength + 3)
			bccTheor = bcc(buffer, 1, innerLength + 2)
			ReDim mybffr2(1)

			If bccTheor <> bccReceived Then
				_errDescr = "Errore di ricezione"
				Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
			End If
			'------------------------------------------------------------
			ReDim trasm(innerLength - 1)

			For iL = 0 To (innerLength - 1)
				trasm(iL) = buffer(iL + 3)
			Next

			mybffr2(0) = trasm(2)
			mybffr2(1) = trasm(1)


			' Any other command code in the reply, NAK included, is a failure.
			If Not (mybffr2(0) = ACK(1) And mybffr2(1) = ACK(0)) Then
				'Errore di comando LOKIPC
				_errDescr = "Errore di ricezione"
				Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
			Else
				iDataLength = trasm(0)
				bccReceived = trasm(3 + iDataLength)
				bccTheor = bcc(trasm, 0, iDataLength + 2)

				If bccTheor <> bccReceived Then
					_errDescr = "Errore di ricezione"
					Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
				Else
					If ((mybffr2(0) = ACK(1)) AndAlso (mybffr2(1) = ACK(0))) Then
						'comando ok e bcc ok
						If iDataLength > 0 Then
							ReDim ReceivedData(iDataLength - 1)
							For iL = 0 To iDataLength - 1
								ReceivedData(iL) = trasm(3 + iL)
							Next
						End If
						Return CALRAVEL_ERR.ERR_SUCCESS
					Else
						_errDescr = "Errore di ricezione"
						Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
					End If
				End If
			End If
		Catch ex As Exception
			' Any other exception is returned as a code, so NetRequest retries it like a bad
			' reply.
			_errDescr = "PICCMD: " & ex.Message
			Return CALRAVEL_ERR.ERR_DRIVER_RECEIVE
		End Try
	End Function

	''' <summary>
	''' XOR of trasm(startb) through trasm(stopb), both ends included. For example, 1, 2 and 3 give
	''' 0.
	''' </summary>
	Private Function bcc(ByVal trasm() As Byte, ByVal startb As Short, ByVal stopb As Integer) As Byte
		Dim iK As Integer
		Dim iBcc As Integer
		For iK = startb To stopb
			iBcc = CInt(trasm(iK)) Xor iBcc
		Next
		Return CByte(iBcc)
	End Function
#End Region
End Class
End Namespace
