' Talks Modbus TCP to one device on port 502. Each public read or write call opens a new socket
' and connects without blocking. It then builds a request frame in strInv, sends it and waits for
' the reply in strRec. Any register values are copied back into the caller's array before the
' socket is closed. ModbusTcpMess passes the frame length and the expected reply length to
' ModbusSendAndWait through the shared fields size and nByteRis, so calls on one instance must not
' overlap. Results are 0 on success, a negative MODBUS_ERRORS value, or a positive socket error
' code, and ExMessage holds the text of the most recent failure.
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.VisualBasic
Imports VR18WrapperLib.VR18Nodes.VR18Devices

Public Class ModbusTcp

#Region "Fields"

    ' field msgs
    Private mConnErr As String = "Connection Error"

    ' field port
    Private Const mDefaultPort As Integer = 502

    ' field address
    Private mAddress As IPAddress


    ' field socket used
    Private MySock As Socket

    ' field string of send
    Private strInv(300) As Byte

    ' field string of receive
    Private strRec(300) As Byte

    ' field string size
    Private size As Byte = 0

    ' field n° byte in receive
    Private nByteRis As Byte

    ' field time of timeout
    Private mTimeoutConn As Integer = 500

    ' field time of timeout for receive answer
    Private mTimeoutRisp As Integer = 500

    ' field num retry
    Private mNumRetry As Integer = 1

    ' group error message
    Public Enum MODBUS_ERRORS
        ''' <summary>
        ''' These codes are negative so they never collide with 0 for success or with the positive
        ''' error codes taken from SocketException.
        ''' </summary>
        ME_ERR_SOCK = -1
        ME_ERR_TIMEOUT_CONNECT = -2
        ME_ERR_CONNECT = -3
        ME_ERR_SEND = -4
        ME_ERR_TIMEOUT = -5
        ME_ERR_COD_MESS = -6
        ME_ERR_DECOD_MESS = -7
    End Enum

#End Region 'Fields

#Region "Properties"

    ''' <summary>
    ''' Only failures set this text and success never clears it, so after a successful call it may
    ''' still hold the message of an earlier failure.
    ''' </summary>
    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property
    Private mExMessage As String

    ' property for address ip
    Public Property Address() As IPAddress
        Get
            Return mAddress
        End Get
        Set(ByVal Value As IPAddress)
            mAddress = Value
        End Set
    End Property

    ' property for timeout of connection
    Public Property TimeoutConn() As Integer
        Get
            Return mTimeoutConn
        End Get
        Set(ByVal Value As Integer)
            mTimeoutConn = Value
        End Set
    End Property

    ' property for timeout of answer
    Public Property TimeoutRisp() As Integer
        Get
            Return mTimeoutRisp
        End Get
        Set(ByVal Value As Integer)
            mTimeoutRisp = Value
        End Set
    End Property

    ' property for n° retry 
    Public Property NumRetry() As Integer
        Get
            Return mNumRetry
        End Get
        Set(ByVal Value As Integer)
            mNumRetry = Value
        End Set
    End Property


#End Region 'Properties

#Region "Public Methods"
    ' function for read holding registers
    Public Function ReadRegisters(ByVal nWord As Byte, ByVal ref As UShort, ByRef Mess() As UShort) As Integer
        ' Mess must already hold at least nWord elements. On success its first nWord entries are
        ' overwritten with the registers starting at ref, and the rest are left as they were.
        Return Me.ModbusTcp_Function(FUNCTIONS.MF_READ_HOLDING_REGISTERS, ref, nWord, Mess)
    End Function


    ' function for input status
    Public Function ReadInput(ByVal nWord As Byte, ByVal ref As UShort, ByRef Mess() As UShort) As Integer
        ' Uses Modbus function 4, which reads input registers, and decodes the reply the same way
        ' as ReadRegisters.
        Return Me.ModbusTcp_Function(FUNCTIONS.MF_READ_INPUT_REGISTERS, ref, nWord, Mess)
    End Function

    ' function for write registers
    Public Function WriteRegisters(ByVal nWord As Byte, ByVal ref As UShort, ByRef Mess() As UShort) As Integer
        ' Only the first nWord elements of Mess are sent, to consecutive registers starting at
        ' ref, and Mess itself is not changed.
        Return Me.ModbusTcp_Function(FUNCTIONS.MF_WRITE_REGISTERS, ref, nWord, Mess)
    End Function

    ' function for write single registers
    Public Function WriteSingleRegister(ByVal ref As UShort, ByRef Mess() As UShort) As Integer
        ' Only Mess(0) is sent, as the value of register ref. The count of 1 does not appear in
        ' the frame, and the expected reply is a fixed 12-byte echo.
        Return Me.ModbusTcp_Function(FUNCTIONS.MF_WRITE_SINGLE_REGISTER, ref, 1, Mess)
    End Function

#End Region ' Public Methods


#Region "Private Methods"

    ' function for create socket
    Private Function OpenSocket() As Boolean
        Dim MyEndPoint As IPEndPoint
        Dim bRet As Boolean = True

        Try
            ' This step only creates the socket and leaves the connection to Connect. A Nothing
            ' address makes the IPEndPoint constructor throw, which becomes a False result here.
            MyEndPoint = New IPEndPoint(Me.mAddress, mDefaultPort)
            MySock = New Socket(MyEndPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
        Catch ex As Exception
            bRet = False
            Me.mExMessage = ex.Message
        End Try

        Return bRet
    End Function

    ' function of connection
    Private Function Connect() As Integer
        Dim ActualTime As DateTime
        Dim rit As Integer = 0

        Try
            ' In non-blocking mode Connect returns at once, and the exception it raises for the
            ' pending connection is ignored below. This lets the wait be bounded by mTimeoutConn
            ' rather than the system connect timeout.
            Me.MySock.Blocking = False

            Try
                Me.MySock.Connect(Me.mAddress, mDefaultPort)
            Catch ex As Exception
            End Try

            ActualTime = Now

            ' Each Poll waits up to 1000 microseconds and becomes True once the socket is
            ' writable, meaning connected, in which case rit stays 0. For example, with
            ' mTimeoutConn at 500 the loop gives up after about half a second with
            ' ME_ERR_TIMEOUT_CONNECT.
            While (Me.MySock.Poll(1000, SelectMode.SelectWrite) <> True)
                If (Now > ActualTime.AddMilliseconds(Me.mTimeoutConn)) Then
                    rit = MODBUS_ERRORS.ME_ERR_TIMEOUT_CONNECT
                    mExMessage = Me.mConnErr
                    Exit While
                End If
            End While

        Catch e As SocketException
            ' A socket error code is returned to the caller unchanged as the result.
            rit = e.ErrorCode
            Me.mExMessage = e.Message
        Catch ex As Exception
            rit = MODBUS_ERRORS.ME_ERR_CONNECT
            mExMessage = ex.Message
        End Try

        Return (rit)
    End Function

    ' function CLOSE SOCKET
    Private Sub CloseSocket()
        If Not (Me.MySock Is Nothing) Then
            Try
                Me.MySock.Close()
                Me.MySock = Nothing
            Catch ex As Exception
                ' no action
            End Try
        End If
    End Sub

    ' function for create string of comand
    Private Function ModbusTcpMess(ByVal UnitId As Byte, ByVal func As FUNCTIONS, ByVal ref As UShort, ByVal WordMess As Byte, ByVal Mess() As UShort) As Boolean
        ' Fills strInv with the MBAP header and the PDU, sets size to the frame length, and sets
        ' nByteRis to the expected reply length. For example, reading 2 holding registers gives
        ' size 12, length byte 6 and nByteRis 13: 9 header and count bytes plus 4 data bytes. Any
        ' exception, such as a count too large for the Byte fields, returns False.
        Dim rit As Boolean = True
        Dim nByte As Byte
        Dim i As Integer

        Try
            ' reset length of request
            Me.size = 0

            ' n° of byte of massage
            nByte = WordMess * 2

            Select Case (func)

                ' case read
                Case FUNCTIONS.MF_READ_HOLDING_REGISTERS
                    Me.size = 12
                    Me.nByteRis = 9 + nByte

                Case FUNCTIONS.MF_READ_INPUT_REGISTERS
                    Me.size = 12
                    Me.nByteRis = 9 + nByte

                ' case write
                Case FUNCTIONS.MF_WRITE_REGISTERS
                    ' For example, writing 3 words gives byte count 6, size 19 and length byte 13,
                    ' while the reply stays a fixed 12 bytes.
                    Me.strInv(12) = nByte
                    Me.size = nByte + 13

                    Me.nByteRis = 12

                    ' write message
                    For i = 0 To WordMess - 1
                        ' Each register value is sent high byte first.
                        Me.strInv(13 + (i * 2)) = CByte((Mess(i) And &HFF00) >> 8)
                        Me.strInv(14 + (i * 2)) = CByte(Mess(i) And &HFF)
                    Next

                Case FUNCTIONS.MF_WRITE_SINGLE_REGISTER
                    size = 12
                    Me.nByteRis = 12
            End Select

            ' heading
            For i = 0 To 4
                ' Bytes 0 to 4 zero the transaction id, the protocol id and the high length byte.
                ' Byte 5 alone can carry the length because size is a Byte.
                Me.strInv(i) = 0
            Next i

            ' length
            Me.strInv(5) = Me.size - 6

            ' Address
            Me.strInv(6) = UnitId

            ' function code
            Me.strInv(7) = CByte(func)

            ' reference
            Me.strInv(8) = CByte((ref And &HFF00) >> 8)
            Me.strInv(9) = CByte(ref And &HFF)

            ' Function 6 carries the register value in these two bytes, where the other functions
            ' carry the word count.
            If (func = FUNCTIONS.MF_WRITE_SINGLE_REGISTER) Then
                Me.strInv(10) = CByte((Mess(0) And &HFF00) >> 8)
                Me.strInv(11) = CByte(Mess(0) And &HFF)
            Else
                ' n of word
                Me.strInv(10) = CByte((WordMess And &HFF00) >> 8)
                Me.strInv(11) = CByte(WordMess And &HFF)
            End If
        Catch ex As Exception
            Me.mExMessage = ex.Message
            rit = False
        End Try

        Return (rit)
    End Function

    ' function for send data and wait answer
    Private Function ModbusSendAndWait() As Integer
        Dim i As Integer
        Dim rit As Integer = 0
        Dim NByteRicv As Integer

        MySock.Blocking = True

        Try
            ' If every attempt gets a short reply, the loop ends with i equal to mNumRetry, and
            ' the check below turns that into ME_ERR_TIMEOUT. A NumRetry of 0 sends nothing and
            ' also reports a timeout. A receive timeout instead raises SocketException, which ends
            ' all attempts and returns that exception's code.
            For i = 0 To Me.mNumRetry - 1
                ' send
                Me.MySock.SendTimeout = 500
                Me.MySock.Send(Me.strInv, Me.size, SocketFlags.None)

                ' receive
                Me.MySock.ReceiveTimeout = Me.mTimeoutRisp
                NByteRicv = Me.MySock.Receive(Me.strRec, Me.nByteRis, SocketFlags.None)


                If (NByteRicv >= Me.nByteRis) Then
                    ' VALID ANSWER
                    Exit For
                End If
            Next

            If (i >= Me.mNumRetry) Then
                ' RETRY GONE
                rit = MODBUS_ERRORS.ME_ERR_TIMEOUT
            End If

        Catch e As SocketException
            rit = e.ErrorCode
            Me.mExMessage = e.Message
        Catch ex As Exception
            rit = MODBUS_ERRORS.ME_ERR_SEND
            Me.mExMessage = ex.Message
        End Try

        Return (rit)
    End Function

    ' function of interaction
    Private Function ModbusTcp_Function(ByVal func As FUNCTIONS, ByVal ref As UShort, ByVal WordMess As Byte, ByRef Mess() As UShort) As Integer
        Dim rit As Integer = 0

        If Not (OpenSocket()) Then
            rit = MODBUS_ERRORS.ME_ERR_CONNECT
            Return (rit)
        End If
        rit = Connect()
        If (rit <> 0) Then
            CloseSocket()
            Return (rit)
        End If

        If Not ModbusTcpMess(255, func, ref, WordMess, Mess) Then
            rit = MODBUS_ERRORS.ME_ERR_COD_MESS
            CloseSocket()
            Return (rit)
        End If

        rit = Me.ModbusSendAndWait()
        If (rit <> 0) Then
            CloseSocket()
            Return (rit)
        End If

        Try
            Dim w As Integer
            ' Reply data starts at byte 9, after the 7-byte MBAP header, the function code and the
            ' byte count, and each register is rebuilt high byte first. For example, bytes 9 and
            ' 10 holding 0x01 and 0x2C give 300 in Mess(0).
            If (func = FUNCTIONS.MF_READ_HOLDING_REGISTERS Or func = FUNCTIONS.MF_READ_INPUT_REGISTERS) Then
                For w = 0 To WordMess - 1
                    Mess(w) = (CLng(Me.strRec((w * 2) + 9)) << 8) + CLng(Me.strRec((w * 2) + 10))
                Next
            End If
        Catch ex As Exception
            Me.mExMessage = ex.Message
            rit = MODBUS_ERRORS.ME_ERR_DECOD_MESS
        End Try

        CloseSocket()
        Return (rit)
    End Function

#End Region 'Private Methods

#Region " Private & Public Enumeration "
    ' code functions
    Private Enum FUNCTIONS
        MF_READ_HOLDING_REGISTERS = &H3
        MF_READ_INPUT_REGISTERS = &H4
        MF_WRITE_REGISTERS = &H10
        MF_WRITE_SINGLE_REGISTER = &H6
    End Enum
#End Region ' Private & Public Enumeration

End Class
