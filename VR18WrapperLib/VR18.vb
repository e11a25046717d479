''' <summary>
''' Reads a remote device's analog channels, totalizers, counters and digital status words through a
''' ModbusTcp object and caches them for indexed, read-only access. Each public Read method builds a
''' new MyMod from RemoteHost and NumRetry, giving half of Timeout to the connect and half to the
''' reply. It then calls private helpers that fill the raw arrays, and only after that computes the
''' scaled arrays. A failure returns False and leaves the reason in ExMessage, plus the device
''' result code in ExCode when the ModbusTcp call itself reported one. The indexed properties only
''' return what the last successful read stored, so a Read call must come first.
''' </summary>
Public Class VR18

    ''' <summary>
    ''' Scale limits for channels 0..17. Their span is 45536 - (-19999) = 65535, one unit per raw
    ''' count, so the scaled value is the raw word minus 19999, shifted by the decimal count.
    ''' </summary>
    Private Const AI_SH As Integer = 45536
    Private Const AI_SL As Integer = -19999
    ''' <summary>
    ''' Scale limits for channels 18..35. The span is again 65535, so a raw 32768 scales to zero.
    ''' </summary>
    Private Const MATH_SL As Integer = -32768
    Private Const MATH_SH As Integer = 32767
    Private Const TOT_SL As Long = 0
    Private Const TOT_SH As Long = 4294967295

    ''' <summary>
    ''' Decimal counts per channel, read from holding registers starting at address 2.
    ''' ConvertiWord2Single uses them both to shift the scale and to round.
    ''' </summary>
    Dim mDecimalPoint(35) As UInt16
    ''' <summary>
    ''' Raw words for channels 0..35. They are overwritten even when the later decimal read fails,
    ''' so they can be newer than mActValue.
    ''' </summary>
    Dim mProcessValue(35) As UInt16
    ''' <summary>
    ''' Scaled channel values, written only after both the raw word read and the decimal read
    ''' succeed.
    ''' </summary>
    Dim mActValue(35) As Single
    Dim mTotalizerDecimalPoint(17) As UInt16
    ''' <summary>
    ''' Totalizers joined from two words each, high word first. mTotalizerDecimalPoint holds one
    ''' decimal count per entry.
    ''' </summary>
    Dim mTotalizerProcessValue(17) As UInt32
    Dim mTotalizerValue(17) As Single
    Dim mCounterValue(5) As UInt16
    Dim mDigitalInput As UInt16
    Dim mDigitalOutput As UInt16
    ''' <summary>
    ''' Six status words from addresses 79..84: entries 0..2 back DigitalInput and entries 3..5 back
    ''' DigitalOutput.
    ''' </summary>
    Dim mDigitalWord(5) As UInt16
    ''' <summary>
    ''' Bit masks indexed by bit position within a word. The constructor fills them in a
    ''' byte-swapped order, so position 0 is bit 8.
    ''' </summary>
    Dim mMask(15) As Int32
    Dim mRemoteHost As System.Net.IPAddress
    Dim mNumRetry As Int32 = 1
    ''' <summary>
    ''' Split in half by each read with integer division: 500 gives 250 to TimeoutConn and 250 to
    ''' TimeoutRisp, and 501 also gives 250 each.
    ''' </summary>
    Dim mTimeout As Int32 = 500
    Dim mExMessage As String
    Dim mExCode As Int32
    ''' <summary>
    ''' Created anew by every public Read method and used by the private helpers, which therefore
    ''' must only run after it has been set.
    ''' </summary>
    Dim MyMod As ModbusTcp

    Public Property RemoteHost() As System.Net.IPAddress
        Get
            Return mRemoteHost
        End Get
        Set(ByVal Value As System.Net.IPAddress)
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
    ''' Default property, so an instance can be indexed directly. Indexes 0..17 are analog channels
    ''' and 18..35 math values; any other index falls through the Get and returns 0.
    ''' </summary>
    Default Public ReadOnly Property ActValue(ByVal index As Integer) As Single
        Get
            If index >= 0 And index < 36 Then
                Return mActValue(index)
            End If
        End Get
    End Property

    Public ReadOnly Property TotalizerValue(ByVal index As Int32) As Single
        Get
            If index >= 0 And index < 18 Then
                Return mTotalizerValue(index)
            End If
        End Get
    End Property

    Public ReadOnly Property CounterValue(ByVal index As Int32) As UInt16
        Get
            If index >= 0 And index < 6 Then
                Return mCounterValue(index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' An index 0..35 picks word index \ 16 (0..2) and bit position index Mod 16 through mMask. For
    ''' example, index 20 tests word 1 at position 4, which is bit 12 (mask 4096). Returns 1 or 0,
    ''' and 0 for an out-of-range index.
    ''' </summary>
    Public ReadOnly Property DigitalInput(ByVal index As Int32) As UInt16
        Get
            If index >= 0 And index < 36 Then
                Dim BitArray As New Specialized.BitVector32(mDigitalWord(index \ 16))
                If BitArray.Item(mMask(index Mod 16)) = True Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same bit selection as DigitalInput but offset by three words, so outputs 0..35 come from
    ''' words 3..5 (addresses 82..84).
    ''' </summary>
    Public ReadOnly Property DigitalOutput(ByVal index As Int32) As UInt16
        Get
            If index >= 0 And index < 36 Then
                Dim BitArray As New Specialized.BitVector32(mDigitalWord(3 + (index \ 16)))
                If BitArray.Item(mMask(index Mod 16)) = True Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Addresses the words by device address 79..84 and a bit position 0..15 that goes through the
    ''' same swapped mask table. Anything else returns 0.
    ''' </summary>
    Public ReadOnly Property Digital(ByVal addr As Int32, ByVal Bit As Byte) As UInt16
        Get
            If addr >= 79 And addr < 85 And Bit >= 0 And Bit < 16 Then
                Dim BitArray As New Specialized.BitVector32(mDigitalWord(addr - 79))
                If BitArray.Item(mMask(Bit)) = True Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Raw status word 0..5 as last read, with no mask remapping.
    ''' </summary>
    Public ReadOnly Property DigitalWord(ByVal index As Int32) As UInt16
        Get
            If index >= 0 And index < 6 Then
                Return mDigitalWord(index)
            End If
        End Get
    End Property


#Region "Channel (Read Only )"

    ''' <summary>
    ''' Refreshes one entry of mActValue. It reads the raw word at input address addr and its
    ''' decimal count at holding address 2+addr, then scales it with the analog range below 18 and
    ''' the math range from 18 on. Reached through ReadChannel and ReadMath.
    ''' </summary>
    Private Function ReadActValue(ByVal addr As UInt16) As Boolean
        'PURPOSE:      Funzione che LEGGE sul VR18 i LOOP da 1 a 36
        'PARAMETERS:   ActValue(0..17) => Valore in Unità Ingegnerizzate
        '              ActValue (18..35) => % dei MATH
        'RETURN:       TRUE se OK 
        '              FALSE se NOT OK
        Try
            'INIT MODBUS
            MyMod = New ModbusTcp
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2
            If ReadProcessValue(addr) = False Then
                Return False
            End If
            If ReadDecimalPoint(addr) = False Then
                Return False
            End If
            'In mProcessValue ho il valore da convertire in Ingegnerizzato
            If addr < 18 Then
                mActValue(addr) = ConvertiWord2Single(mProcessValue(addr), AI_SL, AI_SH, mDecimalPoint(addr))
            Else
                mActValue(addr) = ConvertiWord2Single(mProcessValue(addr), MATH_SL, MATH_SH, mDecimalPoint(addr))
            End If
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        Finally
            MyMod = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same scaling as ReadActValue but for all 36 channels, fetched with two block reads so the
    ''' raw values and the decimal counts each come from a single request.
    ''' </summary>
    Public Function ReadAllAnalog() As Boolean
        Try
            'INIT MODBUS
            MyMod = New ModbusTcp
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2
            If ReadAllProcessValue() = False Then
                Return False
            End If
            If ReadAllDecimalPoint() = False Then
                Return False
            End If
            For i As Integer = 0 To 35
                'In mProcessValue ho il valore da convertire in Ingegnerizzato
                If i < 18 Then
                    mActValue(i) = ConvertiWord2Single(mProcessValue(i), AI_SL, AI_SH, mDecimalPoint(i))
                Else
                    mActValue(i) = ConvertiWord2Single(mProcessValue(i), MATH_SL, MATH_SH, mDecimalPoint(i))
                End If
            Next
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        Finally
            MyMod = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Because both callers' ranges span exactly 65535, the result reduces to (DataIn + SL) /
    ''' 10^DP, rounded to DP decimals. Example with the math range, DataIn 33768 and DP 2: -327.68 +
    ''' 33768 * 655.35 / 65535 = -327.68 + 337.68 = 10.00.
    ''' </summary>
    Private Function ConvertiWord2Single(ByVal DataIn As Long, ByVal SL As Long, ByVal SH As Long, ByVal DP As Integer) As Single
        'Purpose:    Funzione che converte word (0..65535) in un single tra SL,SH.
        'Parameters: DataIn => ingresso (0..65535) 
        '            SL => valore minimo
        '            SH => valore massimo
        'Return:     single :  (SH-SL) * ((Datain-0) / (65535-0) + SL)
        '                      se DP > 0 ritorno con DP decimali
        'Note:       Operazione da proporzione Matematica
        '(DI-SL)/(65535-0)=(P-SL)/(SH-SL)
        '(DI-SL)/65535    =(P-SL)/(SH-SL)
        '(65535)*(P-SL)=(SH-SL)*(DI)
        'P=(SH-SL) * (Datain-0)/(65535-0)+SL
        Dim Ris As Single
        Dim MinimoScala As Single
        Dim MassimoScala As Single

        '21-11-2008  Come mai i segnali sono int, quindi signed???
        MinimoScala = CSng(SL / (10 ^ (DP)))
        MassimoScala = CSng(SH / (10 ^ (DP)))

        Ris = CSng((DataIn * (MassimoScala - MinimoScala)) / 65535 + MinimoScala)
        ' A DP above 15 makes Math.Round throw; the calling Read method's handler catches it and
        ' returns False. A DP of 0 leaves whole numbers.
        Ris = Math.Round(Ris, DP)
        Return Ris
    End Function

    ''' <summary>
    ''' Reads one word from input address addr into mProcessValue(addr). A nonzero ReadInput result
    ''' counts as failure and is copied to mExCode along with the ModbusTcp message.
    ''' </summary>
    Private Function ReadProcessValue(ByVal addr As UInt16) As Boolean
        'NOTE:        Gli indirizzi dei registri sono 0...35

        Try
            Dim tmpReg(0) As UInt16
            Dim res As Integer
            '*********************************************** READ ANALOG VALUES
            res = MyMod.ReadInput(1, addr, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            mProcessValue(addr) = tmpReg(0)
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' One 36-word request from input address 0, so all channels share one snapshot. Values are
    ''' copied only after the request succeeds.
    ''' </summary>
    Private Function ReadAllProcessValue() As Boolean
        'NOTE:        Gli indirizzi dei registri sono 0...35
        Try
            Dim tmpReg(35) As UInt16              'Registri da 0 a 35
            Dim res As Integer
            '*********************************************** READ ANALOG VALUES
            res = MyMod.ReadInput(36, 0, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            For i As Integer = 0 To 35
                mProcessValue(i) = tmpReg(i)
            Next
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Decimal counts sit at holding address 2 + channel; for example, channel 5 is at address 7.
    ''' </summary>
    Private Function ReadDecimalPoint(ByVal addr As UInt16) As Boolean
        'PUROSE:      Funzione che LEGGE i decimali dei registri
        'PARAM IN:    addr => indirizzo del registro da leggere (da 0 a 35)
        'PARAM OUT:   mDecimalPoint(0 .. 35) come in indirizzo
        Try
            Dim tmpReg(0) As UInt16              'Registri da 0 a 0
            Dim res As Integer
            res = MyMod.ReadRegisters(1, CType(2 + addr, UInt16), tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            mDecimalPoint(addr) = tmpReg(0)
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Private Function ReadAllDecimalPoint() As Boolean
        'PUROSE:      Funzione che LEGGE i 36 decimali
        Try
            Dim tmpReg(35) As UInt16              'Registri da 0 a 35
            Dim res As Integer
            ' Holding addresses 2..37 map to channels 0..35.
            res = MyMod.ReadRegisters(36, 2, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            For i As Integer = 0 To 35
                mDecimalPoint(i) = tmpReg(i)
            Next
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "Totalizer and Counter Values (Read Only)"

    ''' <summary>
    ''' Refreshes 18 totalizers and 6 counters. One block read fills the raw arrays, a second step
    ''' reads the decimal counts, then each totalizer becomes raw / 10^decimals. Counters are stored
    ''' raw and are updated even when the decimal read then fails.
    ''' </summary>
    Public Function ReadAllTotAndCount() As Boolean
        Try
            'INIT MODBUS
            MyMod = New ModbusTcp
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2
            If ReadAllTotAndCountProcessValue() = False Then
                Return False
            End If
            If ReadTotDecimalPoint() = False Then
                Return False
            End If
            'In mTotalizerProcessValue ho il valore da convertire in Ingegnerizzato
            'Forumula: TotalizerValue/(10 ^ Decimal point)
            For i As Integer = 0 To 17
                If i < 18 Then
                    ' For example, raw 123456 with 3 decimals gives 123.456, computed in Double
                    ' before narrowing to Single. With 0 decimals the raw value is converted
                    ' directly.
                    If mTotalizerDecimalPoint(i) > 0 Then
                        Dim tmpVal As Double
                        tmpVal = mTotalizerProcessValue(i)
                        Dim decimalPoint As Double = mTotalizerDecimalPoint(i)
                        decimalPoint = System.Math.Pow(10, decimalPoint)
                        tmpVal = tmpVal / decimalPoint
                        mTotalizerValue(i) = CSng(tmpVal)
                    Else
                        mTotalizerValue(i) = mTotalizerProcessValue(i)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        Finally
            MyMod = Nothing
        End Try
    End Function

    Private Function ReadAllTotAndCountProcessValue() As Boolean
        Try
            Dim tmpReg(41) As UInt16 'Registri da 37 a 78
            Dim res As Integer
            ' Reads 42 words from input address 37 (37..78). Words 0..35 are the 18 totalizers as
            ' high/low pairs, and words 36..41 (addresses 73..78) are the counters.
            res = MyMod.ReadInput(42, 37, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            For i As Integer = 0 To 17
                Dim num1 As UInt32 = tmpReg(i * 2)
                Dim num2 As UInt32 = tmpReg((i * 2) + 1)
                ' The high word is shifted into the top 16 bits; for example, words 1 and 2 give
                ' 65538. The low word is below 65536, so the sum stays within UInt32 range.
                mTotalizerProcessValue(i) = CType(((num1 << 16) + num2), UInt32)
            Next
            For i As Integer = 0 To 5
                mCounterValue(i) = tmpReg(i + 36)
            Next

            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decimal counts come from two separate holding blocks: six at &amp;H847 for totalizers 0..5
    ''' and twelve at &amp;HCE4 for totalizers 6..17. Both reads must succeed before either block is
    ''' copied, so a failure keeps the previous counts.
    ''' </summary>
    Private Function ReadTotDecimalPoint() As Boolean
        Try
            Dim tmpReg(5) As UInt16
            Dim tmpRegMC() As UInt16
            Dim res As Integer

            'Registri degli int
            res = MyMod.ReadRegisters(6, &H847, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If

            'Registri dei MC
            ReDim tmpRegMC(11)
            res = MyMod.ReadRegisters(12, &HCE4, tmpRegMC)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If

            For i As Integer = 0 To 5
                mTotalizerDecimalPoint(i) = tmpReg(i)
            Next
            For i As Integer = 0 To 11
                mTotalizerDecimalPoint(i + 6) = tmpRegMC(i)
            Next
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function
#End Region

#Region "Status Variables (Read Only)"

    ''' <summary>
    ''' Refreshes one status word; addr is the device address, 79..84.
    ''' </summary>
    Public Function ReadDigitalValue(ByVal addr As UInt16, ByVal NumBit As Byte) As Boolean
        Try
            'INIT MODBUS
            MyMod = New ModbusTcp
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2

            If ReadDigitalWord(addr) = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refreshes all six status words in one request. The bit properties read from the result.
    ''' </summary>
    Public Function ReadAllDigital() As Boolean
        Try
            'INIT MODBUS
            MyMod = New ModbusTcp
            MyMod.Address = mRemoteHost
            MyMod.NumRetry = mNumRetry
            MyMod.TimeoutConn = mTimeout \ 2
            MyMod.TimeoutRisp = mTimeout \ 2

            If ReadAllDigitalWord() = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Private Function ReadDigitalWord(ByVal addr As UInt16) As Boolean
        'PURPOSE:      Reads one digital word of 16 bits
        'PARAMETER:    addr can be 79, 80, 81, 82, 83, 84
        '              indexed of the array digitalWord(0..5)
        '              digitalWord(addr - 79)
        'RETURN:       True if was possible to read
        'NOTE:         Reading Input
        Try
            Dim tmpReg(0) As UInt16
            Dim res As Integer
            res = MyMod.ReadInput(1, addr, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            ' addr - 79 is computed as Integer, so an address outside 79..84 still reaches the
            ' device. It then gives an invalid index, and the handler turns the resulting
            ' exception into False.
            mDigitalWord(addr - 79) = tmpReg(0)
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Private Function ReadAllDigitalWord() As Boolean
        'PURPOSE:      Reads the 6 digital words of 16 bits
        '              from addr 79, 80, 81, 82, 83, 84
        '              into the array digitalWord(0..5)
        'RETURN:       True if was possible to read
        'NOTE:         Reading Input

        Try
            Dim tmpReg(5) As UInt16
            Dim res As Integer
            ' Six words from input address 79, stored in order so that mDigitalWord(i) holds
            ' address 79 + i.
            res = MyMod.ReadInput(6, 79, tmpReg)
            If res <> 0 Then
                mExCode = res
                mExMessage = MyMod.ExMessage
                Return False
            End If
            For i As Integer = 0 To 5
                mDigitalWord(i) = tmpReg(i)
            Next

            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "Boh?"

    ''' <summary>
    ''' An index 0..17 refreshes that analog channel; the result goes to ActValue(index).
    ''' </summary>
    Public Function ReadChannel(ByVal index As Int32) As Boolean
        Return ReadActValue(index)
    End Function

    ''' <summary>
    ''' An index 0..17 is shifted to 18..35, so math value n lands in ActValue(18 + n).
    ''' </summary>
    Public Function ReadMath(ByVal index As Int32) As Boolean
        Return ReadActValue(index + 18)
    End Function

    ''' <summary>
    ''' CreateMask() gives 1 and CreateMask(m) gives the next bit up. So mMask(8..15) become bits
    ''' 0..7 (1..128) and mMask(0..7) become bits 8..15 (256..32768), and position 0 tests bit 8.
    ''' The low-byte loop must run first because mMask(0) is built from mMask(15).
    ''' </summary>
    Public Sub New()
        mMask(8) = System.Collections.Specialized.BitVector32.CreateMask()
        For I As Integer = 1 To 7
            mMask(8 + I) = System.Collections.Specialized.BitVector32.CreateMask(mMask(7 + I))
        Next
        mMask(0) = System.Collections.Specialized.BitVector32.CreateMask(mMask(15))
        For I As Integer = 1 To 7
            mMask(I) = System.Collections.Specialized.BitVector32.CreateMask(mMask(I - 1))
        Next
    End Sub


#End Region

End Class
