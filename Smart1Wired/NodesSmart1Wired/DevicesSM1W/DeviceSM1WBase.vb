Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars


Namespace NodesSmart1Wired.DevicesSM1W

    ''' <summary>
    ''' Base of the Smart1 Wired devices. A command is two bytes: command(0) names the value (its
    ''' VARS_SM1W number, or CMD_DL_START_DATE) and command(1) is CMD_READ or CMD_WRITE. Dates travel
    ''' as 6 bytes: seconds, minutes, hours, day, month, year - 2000; intervals as seconds, minutes,
    ''' hours; addresses and counts as 16-bit words, low byte first.
    ''' </summary>
    Public MustInherit Class DeviceSM1W
        Inherits CALRAVEL.Nodes.Devices.Device

        Protected Const CMD_READ As Byte = 1
        Protected Const CMD_WRITE As Byte = 2
        Protected Const CMD_DL_START_DATE As Byte = &H40
        ''' <summary>
        ''' Default datalogger address at which the memory is restarted after a download, below the
        ''' end of the 32 KB EEPROM.
        ''' </summary>
        Protected Const _DEF_DL_EEPROM_MEMORY_THRESHOLD As Integer = 30000

        Protected _deviceType As DEVICE_TYPE
        Protected _deviceModel As String
        Protected _enumDeviceModel As Short
        Protected _deviceOrigin As String
        Private _tracing As Boolean

        Public Overrides Property Tracing() As Boolean
            Get
                Return _tracing
            End Get
            Set(ByVal value As Boolean)
                _tracing = value
            End Set
        End Property

        Public Overrides ReadOnly Property DeviceType() As DEVICE_TYPE
            Get
                Return _deviceType
            End Get
        End Property

        Public Overrides ReadOnly Property DeviceModel() As String
            Get
                Return _deviceModel
            End Get
        End Property

        Public Overrides ReadOnly Property DeviceOrigin() As String
            Get
                Return _deviceOrigin
            End Get
        End Property

        Public Overrides ReadOnly Property EnumDeviceModel() As Short
            Get
                Return _enumDeviceModel
            End Get
        End Property

        Protected Function ReadCommands(ByVal varID As VARS_SM1W) As Byte()
            Return New Byte() {CByte(varID), CMD_READ}
        End Function

        Protected Function WriteCommands(ByVal varID As VARS_SM1W) As Byte()
            Return New Byte() {CByte(varID), CMD_WRITE}
        End Function

        ''' <summary>
        ''' Sends command and data with the given protocol settings; the reply data is left in
        ''' cmd.RtnArgs(0). The caller's Args are replaced.
        ''' </summary>
        Private Sub Request(ByVal cmd As TaskCommand, ByVal protocol As CALRAVEL.Nodes.Drivers.ProtocolConfig, ByVal command() As Byte, ByVal data() As Byte)
            Dim args As New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)
            With cmd.Args
                .Clear()
                .Add(command)
                If data IsNot Nothing Then .Add(data)
            End With
            cmd.ProtocolConfig = protocol
            cmd.DriverRequest(args)
        End Sub

        ''' <summary>
        ''' Reads the value of varID with that var's protocol settings.
        ''' </summary>
        Protected Sub SimpleReadRequest(ByVal varID As VARS_SM1W, ByVal cmd As TaskCommand)
            Request(cmd, _vars.ItemFromID(CShort(varID)).ProtocolConfig, ReadCommands(varID), Nothing)
        End Sub

        Private Function ReadText(ByVal varID As VARS_SM1W, ByVal cmd As TaskCommand) As String
            SimpleReadRequest(varID, cmd)
            Dim data() As Byte = CType(cmd.RtnArgs(0), Byte())
            If data Is Nothing Then Return String.Empty
            Return System.Text.Encoding.ASCII.GetString(data).Trim(Chr(0), " "c)
        End Function

        Protected Sub ReadFirmware(ByVal cmd As TaskCommand, ByRef firmware As String)
            firmware = ReadText(VARS_SM1W.VAR_FIRMWARE_VERSION, cmd)
        End Sub

        Protected Sub ReadSerialNumber(ByVal cmd As TaskCommand, ByRef serialNumber As String)
            serialNumber = ReadText(VARS_SM1W.VAR_SERIAL_NUMBER, cmd)
        End Sub

        Protected Sub ReadModel(ByVal cmd As TaskCommand, ByRef model As String)
            model = ReadText(VARS_SM1W.VAR_MODEL, cmd)
        End Sub

        Private Shared Function BytesToDate(ByVal b() As Byte, ByVal offset As Integer) As Date
            Return New Date(2000 + b(offset + 5), b(offset + 4), b(offset + 3), b(offset + 2), b(offset + 1), b(offset))
        End Function

        Private Shared Function DateToBytes(ByVal d As Date) As Byte()
            Return New Byte() {CByte(d.Second), CByte(d.Minute), CByte(d.Hour), CByte(d.Day), CByte(d.Month), CByte(d.Year - 2000)}
        End Function

        ''' <summary>
        ''' The datalogger clock and the seconds left before the next sample.
        ''' </summary>
        Protected Sub ReadDLTime(ByVal cmd As TaskCommand, ByRef deviceTime As Date, ByRef countDown As Double)
            Request(cmd, cmd.Var.ProtocolConfig, ReadCommands(VARS_SM1W.VAR_DL_TIME), Nothing)
            Dim b() As Byte = CType(cmd.RtnArgs(0), Byte())
            deviceTime = BytesToDate(b, 0)
            countDown = b(6) + 256 * b(7)
        End Sub

        Protected Sub WriteDLTime(ByVal deviceTime As Date, ByVal cmd As TaskCommand)
            Request(cmd, cmd.Var.ProtocolConfig, WriteCommands(VARS_SM1W.VAR_DL_TIME), DateToBytes(deviceTime))
        End Sub

        Protected Sub ReadDLStartLoggingDate(ByVal cmd As TaskCommand, ByRef startDate As Date)
            Request(cmd, cmd.Var.ProtocolConfig, New Byte() {CMD_DL_START_DATE, CMD_READ}, Nothing)
            startDate = BytesToDate(CType(cmd.RtnArgs(0), Byte()), 0)
        End Sub

        ''' <summary>
        ''' The sampling interval in seconds.
        ''' </summary>
        Protected Sub ReadDLTriggerTime(ByVal cmd As TaskCommand, ByRef secs As Double)
            Request(cmd, cmd.Var.ProtocolConfig, ReadCommands(VARS_SM1W.VAR_DL_TRIGGERTIME), Nothing)
            Dim b() As Byte = CType(cmd.RtnArgs(0), Byte())
            secs = b(0) + 60 * b(1) + 3600 * b(2)
        End Sub

        ''' <summary>
        ''' Programs the sampling interval as seconds, minutes, hours.
        ''' </summary>
        Protected Overridable Sub WriteDLTriggerTime(ByVal secs As Double, ByVal cmd As TaskCommand)
            Dim span As TimeSpan = TimeSpan.FromSeconds(secs)
            Request(cmd, cmd.Var.ProtocolConfig, WriteCommands(VARS_SM1W.VAR_DL_TRIGGERTIME), New Byte() {CByte(span.Seconds), CByte(span.Minutes), CByte(span.Hours)})
        End Sub

        Protected Sub WriteDLRollover(ByVal rollover As Boolean, ByVal cmd As TaskCommand)
            Request(cmd, cmd.Var.ProtocolConfig, WriteCommands(VARS_SM1W.VAR_DL_ROLLOVER), New Byte() {CByte(IIf(rollover, 1, 0))})
        End Sub

        ''' <summary>
        ''' Empties the datalogger memory; logging starts again at address 6.
        ''' </summary>
        Protected Sub RestartEeprom(ByVal cmd As TaskCommand)
            Request(cmd, cmd.Var.ProtocolConfig, WriteCommands(VARS_SM1W.VAR_DL_RESET_EEPROM), Nothing)
        End Sub

        ''' <summary>
        ''' The next free datalogger address and how many times the memory rolled over.
        ''' </summary>
        Protected Sub ReadEEPROMLastAddress(ByVal cmd As TaskCommand, ByRef lastAddress As Integer, ByRef rolloverCount As Integer)
            Request(cmd, cmd.Var.ProtocolConfig, ReadCommands(VARS_SM1W.VAR_DL_EEPROM_LASTADDR), Nothing)
            Dim b() As Byte = CType(cmd.RtnArgs(0), Byte())
            lastAddress = b(0) + 256 * b(1)
            rolloverCount = b(2) + 256 * b(3)
        End Sub

        ''' <summary>
        ''' Reads count bytes of datalogger memory from address start.
        ''' </summary>
        Protected Sub ReadEEPROM(ByVal cmd As TaskCommand, ByVal start As Integer, ByVal count As Integer, ByRef data() As Byte)
            Request(cmd, cmd.Var.ProtocolConfig, ReadCommands(VARS_SM1W.VAR_DL_EEPROM), New Byte() {CByte(start And &HFF), CByte(start >> 8), CByte(count)})
            data = CType(cmd.RtnArgs(0), Byte())
            If data Is Nothing Then data = New Byte() {}
        End Sub

    End Class

End Namespace
