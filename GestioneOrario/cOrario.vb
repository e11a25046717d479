' Stores a weekly availability timetable as seven integers, one per day, whose low 24 bits mark
' that day's hours. The constructor builds one bit mask per hour, GiornoOra reads or writes one
' day/hour bit through those masks, and Reperibile applies the same test to a date.
Imports System.Collections.Specialized

'*** NON ELIMINARE QUESTO CODICE DI SERIALIZZAZIONE ***
<Serializable()> Public Class cOrario
    Implements ICloneable

    ''' <summary>
    ''' Indexed as DayOfWeek numbers days, so 0 is Sunday and 6 is Saturday.
    ''' </summary>
    Private mGiorno() As Integer = New Integer(6) {}
    Private mMask() As Integer = New Integer(23) {}

    Default Property Giorno(ByVal index As Integer) As Integer
        Get
            Return mGiorno(index)
        End Get
        Set(ByVal Value As Integer)
            mGiorno(index) = Value
        End Set
    End Property

    Property Mask(ByVal index As Integer) As Integer
        Get
            Return mMask(index)
        End Get
        Set(ByVal Value As Integer)
            mMask(index) = Value
        End Set
    End Property

    Property GiornoOra(ByVal index As Integer, ByVal Ora As Integer) As Boolean
        Get
            Dim mBit As New BitVector32(mGiorno(index))

            Return mBit.Item(mMask(Ora))
        End Get
        Set(ByVal value As Boolean)
            Dim mBit As New BitVector32(mGiorno(index))

            mBit.Item(mMask(Ora)) = value
            ' BitVector32 is a structure, so the changed bits must be copied back into the array.
            mGiorno(index) = mBit.Data
        End Set
    End Property
    Public Sub New()
        mMask(0) = BitVector32.CreateMask
        ' Each mask is the previous one shifted left one bit: 1, 2, 4, and so on up to 2^23 for
        ' hour 23.
        For mCont As Integer = 1 To 23
            mMask(mCont) = BitVector32.CreateMask(mMask(mCont - 1))
        Next
    End Sub

    Public Function Reperibile(ByVal iTime As Date) As Boolean

        Dim mRetVal As Boolean = False
        Dim mBit As New BitVector32(mGiorno(iTime.DayOfWeek))

        If mBit.Item(mMask(iTime.Hour)) Then
            mRetVal = True
        End If

        Return mRetVal
    End Function

    Public Function ReperibileAdesso() As Boolean
        Return Reperibile(Now)
    End Function

    Public Function CloneMe() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    Public Shadows Function Clone() As cOrario
        Return ClassiBase.GlobalFunctions.CloneObject(Of cOrario)(Me)
    End Function

End Class
