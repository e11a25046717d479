''' <summary>
''' A stored block of measures (tables Blocchi / Misure): NumeroMisure samples taken every
''' TempoCampionamento seconds from InizioMisure. The values are held only once loaded.
''' </summary>
Public Class cBlocco
    Private mNumeroBlocco As Integer
    Private mInizioMisure As Date
    Private mTempoCampionamento As Short
    Private mNumeroMisure As Integer
    Private mValori() As Single = New Single() {}

    Public Property NumeroBlocco() As Integer
        Get
            Return mNumeroBlocco
        End Get
        Set(ByVal value As Integer)
            mNumeroBlocco = value
        End Set
    End Property

    Public Property InizioMisure() As Date
        Get
            Return mInizioMisure
        End Get
        Set(ByVal value As Date)
            mInizioMisure = value
        End Set
    End Property

    ' secondi tra due misure
    Public Property TempoCampionamento() As Short
        Get
            Return mTempoCampionamento
        End Get
        Set(ByVal value As Short)
            mTempoCampionamento = value
        End Set
    End Property

    ''' <summary>
    ''' Setting it also sizes the values to that many measures (all 0).
    ''' </summary>
    Public Property NumeroMisure() As Integer
        Get
            Return mNumeroMisure
        End Get
        Set(ByVal value As Integer)
            mNumeroMisure = value
            ReDim mValori(Math.Max(value, 0) - 1)
        End Set
    End Property

    ''' <summary>
    ''' The number of measures, leaving the values as they are.
    ''' </summary>
    Public Property NumeroMisureSenzaRedim() As Integer
        Get
            Return mNumeroMisure
        End Get
        Set(ByVal value As Integer)
            mNumeroMisure = value
        End Set
    End Property

    Public Property Valore(ByVal i As Integer) As Single
        Get
            Return mValori(i)
        End Get
        Set(ByVal value As Single)
            mValori(i) = value
        End Set
    End Property

    ' libera il vettore delle misure (il numero di misure resta)
    Public Sub LiberaMemoria()
        mValori = New Single() {}
    End Sub
End Class
