Namespace NodesSmart1Wired.DevicesSM1W

    ''' <summary>
    ''' Value conversions shared by the Smart1 Wired devices. A PIC float is 4 bytes: exponent
    ''' (bias 127, 0 means zero), then sign bit and the 23-bit mantissa, high byte first.
    ''' </summary>
    Public Class CommonSM1W
        Private Shared ReadOnly _value As New CommonSM1W

        Public Shared ReadOnly Property Value() As CommonSM1W
            Get
                Return _value
            End Get
        End Property

        Public Function PicFloattoPC(ByVal data() As Byte) As Single
            If data(0) = 0 Then Return 0
            Dim bits As Integer = (CInt(data(1) And &H80) << 24) Or (CInt(data(0)) << 23) Or _
                (CInt(data(1) And &H7F) << 16) Or (CInt(data(2)) << 8) Or data(3)
            Return BitConverter.ToSingle(BitConverter.GetBytes(bits), 0)
        End Function

        Public Sub SinglePCtoPicFloat(ByVal value As Single, ByRef data() As Byte)
            Dim bits As Integer = BitConverter.ToInt32(BitConverter.GetBytes(value), 0)
            data = New Byte(3) {}
            data(0) = CByte((bits >> 23) And &HFF)
            data(1) = CByte(((bits >> 24) And &H80) Or ((bits >> 16) And &H7F))
            data(2) = CByte((bits >> 8) And &HFF)
            data(3) = CByte(bits And &HFF)
        End Sub

        ''' <summary>
        ''' A logged value: 16 bits offset by 32768, in tenths. Example: &amp;H80, &amp;HFA give 25.0.
        ''' </summary>
        Public Function UnpackValue(ByVal high As Byte, ByVal low As Byte) As Single
            Return CSng((CInt(high) * 256 + low - 32768) / 10)
        End Function

        ''' <summary>
        ''' Magnus formula: relative humidity in percent and temperature in °C give the dew point in °C.
        ''' </summary>
        Public Function DewPointOf(ByVal relativeHumidity As Single, ByVal temperature As Single) As Single
            Dim gamma As Double = 17.27 * temperature / (237.7 + temperature) + Math.Log(relativeHumidity / 100)
            Return CSng(237.7 * gamma / (17.27 - gamma))
        End Function
    End Class

End Namespace
