''' <summary>Classe record usata per conservare gli elementi da mandare in stampa</summary>
''' <remarks></remarks>
Public Class cRecRep
    ''' <summary>
    ''' The three Tempo fields pair by number with the three Valore fields, so Tempo1 goes with
    ''' Valore1; every field is kept as text exactly as assigned, and any field never set stays
    ''' Nothing.
    ''' </summary>
    Private mTempo1 As String
    Private mTempo2 As String
    Private mTempo3 As String
    Private mValore1 As String
    Private mValore2 As String
    Private mValore3 As String
#Region "Proprieta'"
    ''' <summary>
    ''' Each property reads and writes its field directly, with no formatting, trimming or check on
    ''' the text, so callers must pass strings already shaped for printing.
    ''' </summary>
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
    Public Property Valore1() As String
        Get
            Return mValore1
        End Get
        Set(ByVal Value As String)
            mValore1 = Value
        End Set
    End Property
    Public Property Valore2() As String
        Get
            Return mValore2
        End Get
        Set(ByVal Value As String)
            mValore2 = Value
        End Set
    End Property
    Public Property Valore3() As String
        Get
            Return mValore3
        End Get
        Set(ByVal Value As String)
            mValore3 = Value
        End Set
    End Property
#End Region
End Class
