''' <summary>Classe record usata per conservare gli elementi da mandare in stampa</summary>
''' <remarks></remarks>
Public Class cRecRepInt
    ''' <summary>
    ''' The times stay as text while the three values are Single numbers; Tempo fields never
    ''' assigned remain Nothing, unlike the values, which start at zero.
    ''' </summary>
    Private mTempo1 As String
    Private mTempo2 As String
    Private mTempo3 As String
    Private mValore1 As Single
    Private mValore2 As Single
    Private mValore3 As Single
#Region "Proprieta'"
    ''' <summary>
    ''' Sets each value to zero, so a record never filled reports 0 for every Valore instead of
    ''' Nothing as cRecRep would.
    ''' </summary>
    Public Sub New()
        mValore1 = 0
        mValore2 = 0
        mValore3 = 0
    End Sub
    Public Property Tempo1() As String
        Get
            Return mTempo1
        End Get
        Set(ByVal Value As String)
            mTempo1 = Value
        End Set
    End Property
    Public Property Tempo2() As String
        Get
            Return mTempo2
        End Get
        Set(ByVal Value As String)
            mTempo2 = Value
        End Set
    End Property
    Public Property Tempo3() As String
        Get
            Return mTempo3
        End Get
        Set(ByVal Value As String)
            mTempo3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Setters store the Single unchanged; any rounding or formatting for printing has to be
    ''' applied by whoever reads the value.
    ''' </summary>
    Public Property Valore1() As Single
        Get
            Return mValore1
        End Get
        Set(ByVal Value As Single)
            mValore1 = Value
        End Set
    End Property
    Public Property Valore2() As Single
        Get
            Return mValore2
        End Get
        Set(ByVal Value As Single)
            mValore2 = Value
        End Set
    End Property
    Public Property Valore3() As Single
        Get
            Return mValore3
        End Get
        Set(ByVal Value As Single)
            mValore3 = Value
        End Set
    End Property
#End Region
End Class
