' Polls a power meter over Modbus TCP and caches 36 floating-point readings. ReadAllProcessValue
' creates a new ModbusTcp client for RemoteHost, reads 72 input registers from address &H100A in
' one request, and joins each consecutive pair of 16-bit words into one Single in
' mMainProcessValue. All other readings properties only read that cache at fixed slots, so they
' are current only after a successful ReadAllProcessValue. A failed read returns False, leaves the
' cache unchanged and reports through ExMessage.
Imports peldedor.Adranon
Imports System.Net
Imports peldedor.calcara

Public Class PowerMeter
    ''' <summary>
    ''' Slots 0..35, one per register pair; they keep the last successfully read values, or 0 before
    ''' any read.
    ''' </summary>
    Private mMainProcessValue(35) As Single
    Private mRemoteHost As IPAddress
    Private mNumRetry As Integer = 1
    ''' <summary>
    ''' Total budget that ReadAllProcessValue splits evenly between the connect and response
    ''' timeouts.
    ''' </summary>
    Private mTimeout As Integer = 500
    Private mExMessage As String
    Private mExCode As Integer
    ''' <summary>
    ''' Holds a client only while ReadAllProcessValue runs; its Finally block sets it back to
    ''' Nothing.
    ''' </summary>
    Private MyMod As ModbusTcp

    Public Property RemoteHost() As IPAddress
        Get
            Return mRemoteHost
        End Get
        Set(ByVal Value As IPAddress)
            mRemoteHost = Value
        End Set
    End Property

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property
    Public ReadOnly Property ExCode() As Integer
        Get
            Return mExCode
        End Get
    End Property

    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal Value As Integer)
            mTimeout = Value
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
    ''' Any slot 0..35 by raw position; an index outside that range falls through without a Return
    ''' and yields 0, the Single default, instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property MainProcessValue(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 36 Then
                Return mMainProcessValue(index)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each indexed group below maps index 0..2 to a base slot plus index, and also returns 0 for
    ''' any other index.
    ''' </summary>
    Public ReadOnly Property LineVoltage(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index)
            End If
        End Get
    End Property
    Public ReadOnly Property LineVoltageAverage() As Single
        Get
            Return mMainProcessValue(3)
        End Get
    End Property
    Public ReadOnly Property PhaseVoltage(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 4)
            End If
        End Get
    End Property
    Public ReadOnly Property PhaseVoltageAverage() As Single
        Get
            Return mMainProcessValue(7)
        End Get
    End Property
    Public ReadOnly Property [Current](ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 8)
            End If
        End Get
    End Property
    Public ReadOnly Property CurrentAverage() As Single
        Get
            Return mMainProcessValue(11)
        End Get
    End Property
    Public ReadOnly Property NeutralCurrent() As Single
        Get
            Return mMainProcessValue(12)
        End Get
    End Property
    Public ReadOnly Property Frequency() As Single
        Get
            Return mMainProcessValue(13)
        End Get
    End Property
    ''' <summary>
    ''' Slots 14..16, e.g. ActivePower(2) reads slot 16, which was built from register words 32 and
    ''' 33.
    ''' </summary>
    Public ReadOnly Property ActivePower(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 14)
            End If
        End Get
    End Property
    Public ReadOnly Property TotalActivePower() As Single
        Get
            Return mMainProcessValue(17)
        End Get
    End Property
    Public ReadOnly Property ReactivePower(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 18)
            End If
        End Get
    End Property
    Public ReadOnly Property TotalReactivePower() As Single
        Get
            Return mMainProcessValue(21)
        End Get
    End Property
    Public ReadOnly Property ApparentPower(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 22)
            End If
        End Get
    End Property
    Public ReadOnly Property TotalApparentPower() As Single
        Get
            Return mMainProcessValue(25)
        End Get
    End Property

    Public ReadOnly Property PowerFactor(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 26)
            End If
        End Get
    End Property
    Public ReadOnly Property PowerFactorAverage() As Single
        Get
            Return mMainProcessValue(29)
        End Get
    End Property
    Public ReadOnly Property VoltagePhaseAngle(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 30)
            End If
        End Get
    End Property
    Public ReadOnly Property CurrentPhaseAngle(ByVal index As Integer) As Single
        Get

            If index >= 0 And index < 3 Then
                Return mMainProcessValue(index + 33)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Copies Data1's two bytes to positions 0-1 and Data2's to 2-3, then reinterprets the four
    ''' bytes with BitConverter in the machine's byte order. On a little-endian machine Data1 is the
    ''' low word: Data1 = &amp;H0000 and Data2 = &amp;H3F80 give bytes 00 00 80 3F, which is 1.0.
    ''' </summary>
    Private Function ConvertiWord2Single(ByVal Data1 As UInt16, ByVal Data2 As UInt16) As Single
        Dim DArray() As Byte
        Dim Set1() As Byte
        Dim Set2() As Byte
        Dim Value As Single
        Set1 = BitConverter.GetBytes(Data1)
        Set2 = BitConverter.GetBytes(Data2)
        Dim i As Int32
        ReDim DArray(3)
        For i = 0 To 1
            DArray(i) = Set1(i)
            DArray(i + 2) = Set2(i)
        Next
        Value = BitConverter.ToSingle(DArray, 0)
        ConvertiWord2Single = Value
    End Function
    Public Function ReadAllProcessValue() As Boolean
        Try
            MyMod = New ModbusTcp()
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            ' Integer division halves the budget for each phase, e.g. 500 gives 250 and 250, while
            ' a Timeout of 1 gives 0.
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2
            Dim MDataAll(71) As UInt16
            Dim errCode As Integer
            ' 72 words = 36 values × 2 registers, and MDataAll(71) holds exactly 72 elements. A
            ' nonzero code means the read failed.
            errCode = MyMod.ReadInput(72, &H100A, MDataAll)
            If errCode <> 0 Then
                mExCode = errCode
                mExMessage = MyMod.ExMessage
                Return False
            End If

            Dim i As Integer
            For i = 0 To 35
                ' Value i comes from words 2i and 2i+1, e.g. i = 13 (Frequency) uses words 26 and
                ' 27.
                mMainProcessValue(i) = ConvertiWord2Single(MDataAll(i * 2), MDataAll((i * 2) + 1))
            Next
            Return True
        Catch ex As Exception
            ' mExCode is not set here, so after an exception ExCode still shows whatever an
            ' earlier failure stored.
            mExMessage = ex.Message
            Return False
        Finally
            ' Runs on every path, so no ModbusTcp instance is reused between calls.
            MyMod = Nothing
        End Try
    End Function

End Class
