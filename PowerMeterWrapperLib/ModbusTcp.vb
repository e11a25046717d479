' Performs Modbus TCP register reads and writes against one device address, opening a fresh socket
' for every request. Each public call goes through ModbusTcp_Function, which opens a socket,
' connects within TimeoutConn, builds the request frame, sends it and waits for the reply with
' retries, decodes read replies into the caller's array, and closes the socket. The request and
' reply buffers and the frame sizes are instance fields reused by every call. Calls return 0 on
' success and otherwise a MODBUS_ERRORS value or a socket error code, with the exception text left
' in ExMessage.
Option Strict On
Option Explicit On
Imports System.Net
Imports System.Net.Sockets

Public Class ModbusTcp
    Private mConnErr As String = "Connection Error"
    Private Const mDefaultPort As Integer = 502
    Private mAddress As IPAddress
    Private MySock As Socket
    ''' <summary>
    ''' Request frame buffer; only the first size bytes are sent.
    ''' </summary>
    Private strInv(300) As Byte
    ''' <summary>
    ''' Reply buffer; for reads, register data starts at index 9.
    ''' </summary>
    Private strRec(300) As Byte
    Private size As Byte = 0
    ''' <summary>
    ''' Reply length to wait for, set by ModbusTcpMess together with size.
    ''' </summary>
    Private nByteRis As Byte
    ''' <summary>
    ''' Connect timeout in milliseconds, checked by the polling loop in Connect.
    ''' </summary>
    Private mTimeoutConn As Integer = 500
    ''' <summary>
    ''' Receive timeout in milliseconds, applied before each Receive.
    ''' </summary>
    Private mTimeoutRisp As Integer = 500
    ''' <summary>
    ''' Number of send attempts; zero or less skips sending and yields ME_ERR_TIMEOUT.
    ''' </summary>
    Private mNumRetry As Integer = 1
    Private mExMessage As String

    Private Enum FUNCTIONS
        MF_READ_HOLDING_REGISTERS = 3
        MF_READ_INPUT_REGISTERS = 4
        MF_WRITE_REGISTERS = 16
        MF_WRITE_SINGLE_REGISTER = 6
    End Enum

    Public Enum MODBUS_ERRORS
        ME_ERR_SOCK = -1
        ME_ERR_TIMEOUT_CONNECT = -2
        ME_ERR_CONNECT = -3
        ME_ERR_SEND = -4
        ME_ERR_TIMEOUT = -5
        ME_ERR_COD_MESS = -6
        ME_ERR_DECOD_MESS = -7
    End Enum

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    Public Property Address() As IPAddress
        Get
            Return mAddress
        End Get
        Set(ByVal Value As IPAddress)
            mAddress = Value
        End Set
    End Property

    Public Property TimeoutConn() As Integer
        Get
            Return mTimeoutConn
        End Get
        Set(ByVal Value As Integer)
            mTimeoutConn = Value
        End Set
    End Property

    Public Property TimeoutRisp() As Integer
        Get
            Return mTimeoutRisp
        End Get
        Set(ByVal Value As Integer)
            mTimeoutRisp = Value
        End Set
    End Property

    Public Property NumRetry() As Integer
        Get
            Return mNumRetry
        End Get
        Set(ByVal Value As Integer)
            mNumRetry = Value
        End Set
    End Property

    ''' <summary>
    ''' Only creates the socket for port 502, with no network traffic, so a failure here comes from
    ''' the address and is reported through ExMessage.
    ''' </summary>
    Private Function OpenSocket() As Boolean
        Dim endPoint As IPEndPoint
        Dim bRet As Boolean = True
        Try

            endPoint = New IPEndPoint(mAddress, mDefaultPort)
            MySock = New Socket(endPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        Catch ex As Exception
            bRet = False
            mExMessage = ex.Message
        End Try
        Return bRet
    End Function

    Private Function Connect() As Integer
        Dim iRet As Integer = 0
        Try
            ' In non-blocking mode Connect returns at once, and the exception it raises while the
            ' connection is pending is swallowed; polling below decides the outcome.
            MySock.Blocking = False
            Try
                MySock.Connect(mAddress, mDefaultPort)
            Catch ex As Exception

            End Try
            Dim tmStartConn As DateTime = Now
            While True
                ' Each Poll waits 1000 microseconds; a writable socket ends the wait, otherwise
                ' the loop runs until TimeoutConn milliseconds have passed since tmStartConn.
                If MySock.Poll(1000, SelectMode.SelectWrite) Then
                    Exit While
                End If
                If Now > tmStartConn.AddMilliseconds(mTimeoutConn) Then
                    iRet = MODBUS_ERRORS.ME_ERR_TIMEOUT_CONNECT
                    mExMessage = mConnErr
                    ' Exit Try leaves with the timeout code still in iRet.
                    Exit Try
                End If
            End While
        Catch sockErr As SocketException
            iRet = sockErr.ErrorCode
            mExMessage = sockErr.Message
        Catch exc As Exception
            iRet = MODBUS_ERRORS.ME_ERR_CONNECT
            mExMessage = exc.Message
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Errors while closing are ignored so cleanup never replaces the result already computed.
    ''' </summary>
    Private Sub CloseSocket()
        If Not MySock Is Nothing Then
            Try
                MySock.Close()
                MySock = Nothing
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills strInv with a Modbus TCP frame: bytes 0-4 zero, byte 5 the count of bytes after it,
    ''' byte 6 UnitId, byte 7 the function code, bytes 8-9 the start register big-endian, bytes
    ''' 10-11 the register count or single value, then for multi-register writes a byte count and
    ''' the data. Example: reading 10 registers gives nByte 20, size 12, length byte 6 and an
    ''' expected reply of 29 bytes.
    ''' </summary>
    Private Function ModbusTcpMess(ByVal UnitId As Byte, ByVal func As FUNCTIONS, ByVal ref As UInt16, ByVal WordMess As Byte, _
                                     ByVal Mess() As UInt16) As Boolean
        Dim bRet As Boolean = True
        Dim iWord As Integer
        Dim iByte As Integer
        Try
            size = 0
            ' WordMess above 127 makes this conversion overflow, which the Catch turns into a
            ' False return; size or nByteRis also overflow for writes above 121 words and reads
            ' above 123.
            Dim nByte As Byte = CType(WordMess * 2, Byte)
            'server
            Select Case func
                Case FUNCTIONS.MF_READ_HOLDING_REGISTERS
                    size = 12
                    ' A read reply carries 9 bytes (7-byte header, function code, byte count)
                    ' before the register data.
                    nByteRis = CType(9 + nByte, Byte)
                Case FUNCTIONS.MF_READ_INPUT_REGISTERS
                    size = 12
                    nByteRis = CType(9 + nByte, Byte)
                Case FUNCTIONS.MF_WRITE_REGISTERS
                    ' Writing 2 registers gives nByte 4, size 17 and length byte 11; the reply is
                    ' a 12-byte echo of address and count.
                    strInv(12) = nByte
                    'n byte word + 13 byte di trama
                    size = CType(nByte + 13, Byte)
                    nByteRis = 12
                    For iWord = 0 To WordMess - 1
                        strInv(13 + iWord * 2) = CType((Mess(iWord) And &HFF00S) >> 8, Byte)
                        strInv(14 + iWord * 2) = CType(Mess(iWord) And &HFFS, Byte)
                    Next
                Case FUNCTIONS.MF_WRITE_SINGLE_REGISTER
                    size = 12
                    nByteRis = 12
            End Select

            For iByte = 0 To 4
                strInv(iByte) = 0
            Next
            '2 byte id transizione - 2 byte id protocollo
            'lunghezza NByte
            strInv(5) = CType(size - 6, Byte)
            strInv(6) = UnitId
            strInv(7) = CType(func, Byte)
            strInv(8) = CType((ref And &HFF00S) >> 8, Byte)
            strInv(9) = CType(ref And &HFFS, Byte)
            If func = FUNCTIONS.MF_WRITE_SINGLE_REGISTER Then
                ' A single-register write carries the value itself, taken from Mess(0), where
                ' other functions put the count.
                strInv(10) = CType((Mess(0) And &HFF00S) >> 8, Byte)
                strInv(11) = CType(Mess(0) And &HFFS, Byte)
            Else
                'numero di word
                strInv(10) = CType((WordMess And &HFF00S) >> 8, Byte)
                strInv(11) = CType(WordMess And &HFFS, Byte)
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Blocking mode lets SendTimeout and ReceiveTimeout apply. A reply of at least nByteRis bytes
    ''' returns 0; a shorter one causes another send, and after NumRetry short replies
    ''' ME_ERR_TIMEOUT is returned. A receive timeout raises a SocketException, which ends the loop
    ''' at once and returns its error code.
    ''' </summary>
    Private Function ModbusSendAndWait() As Integer
        MySock.Blocking = True
        Dim iRet As Integer = 0
        Try

            For i As Integer = 0 To mNumRetry - 1
                MySock.SendTimeout = 500
                MySock.Send(strInv, size, SocketFlags.None)
                MySock.ReceiveTimeout = mTimeoutRisp
                Dim iRec As Integer
                iRec = MySock.Receive(strRec, nByteRis, SocketFlags.None)
                If iRec >= nByteRis Then
                    Exit Try
                End If
            Next i
            iRet = MODBUS_ERRORS.ME_ERR_TIMEOUT
        Catch socketEx As SocketException
            iRet = socketEx.ErrorCode
            mExMessage = socketEx.Message
        Catch ex As Exception
            iRet = MODBUS_ERRORS.ME_ERR_SEND
            mExMessage = ex.Message
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Runs the request steps in order; once the socket exists, any failing step closes it and
    ''' returns that step's code. The unit id is always &amp;HFF. For reads, Mess must already hold
    ''' at least WordMess elements, or decoding fails with ME_ERR_DECOD_MESS.
    ''' </summary>
    Private Function ModbusTcp_Function(ByVal func As FUNCTIONS, ByVal ref As UInt16, ByVal WordMess As Byte, ByRef Mess() As UInt16) As Integer
        Dim iRet As Integer = 0
        If Not OpenSocket() Then
            iRet = MODBUS_ERRORS.ME_ERR_CONNECT
            Return iRet
        End If
        iRet = Connect()
        If iRet <> 0 Then
            CloseSocket()
            Return iRet
        End If
        If Not ModbusTcpMess(&HFF, func, ref, WordMess, Mess) Then
            iRet = MODBUS_ERRORS.ME_ERR_COD_MESS
            CloseSocket()
            Return iRet
        End If
        iRet = ModbusSendAndWait()
        If iRet <> 0 Then
            CloseSocket()
            Return iRet
        End If
        Dim iWord As Integer
        Try
            If (func = FUNCTIONS.MF_READ_HOLDING_REGISTERS) Or _
                (func = FUNCTIONS.MF_READ_INPUT_REGISTERS) Then
                For iWord = 0 To WordMess - 1
                    ' Each register is rebuilt big-endian; reply bytes 0x01 and 0x2C at indices 9
                    ' and 10 give 300.
                    Mess(iWord) = CType((CType(strRec(9 + iWord * 2), UInt16) << 8) + CType(strRec(10 + iWord * 2), UInt16), UInt16)
                Next
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            iRet = MODBUS_ERRORS.ME_ERR_DECOD_MESS
        End Try
        CloseSocket()
        Return iRet
    End Function

    Public Function ReadRegisters(ByVal nWord As Byte, ByVal ref As UInt16, ByRef Mess() As UInt16) As Integer
        Return ModbusTcp_Function(FUNCTIONS.MF_READ_HOLDING_REGISTERS, ref, nWord, Mess)
    End Function

    Public Function ReadInput(ByVal nWord As Byte, ByVal ref As UInt16, ByRef Mess() As UInt16) As Integer
        Return ModbusTcp_Function(FUNCTIONS.MF_READ_INPUT_REGISTERS, ref, nWord, Mess)
    End Function

    Public Function WriteRegisters(ByVal nWord As Byte, ByVal ref As UInt16, ByRef Mess() As UInt16) As Integer
        Return ModbusTcp_Function(FUNCTIONS.MF_WRITE_REGISTERS, ref, nWord, Mess)
    End Function

    ''' <summary>
    ''' Writes Mess(0) to register ref, so the array needs at least one element.
    ''' </summary>
    Public Function WriteSingleRegister(ByVal ref As UInt16, ByRef Mess() As UInt16) As Integer
        Return ModbusTcp_Function(FUNCTIONS.MF_WRITE_SINGLE_REGISTER, ref, 1, Mess)
    End Function
End Class
