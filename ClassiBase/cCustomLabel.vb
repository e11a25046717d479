''' <summary>
''' A label shown in place of values that satisfy its limits: the first operator against PrimoLimite
''' and, unless it is OL_NO, the second operator against SecondoLimite.
''' </summary>
<Serializable()> _
Public Class cCustomLabel
    Implements IMyCollObj(Of Integer)

    ' The values follow the combo items of fNuovaEtichetta: "=", ">", ">=" for the first
    ' operator, "No", "<", "<=" for the second.
    Public Enum OPERATORE_LABEL
        ''' <summary>
        ''' When the second operator is OL_NO, IsLabel skips the second test entirely, so the label
        ''' has no upper limit.
        ''' </summary>
        OL_NO = 0
        OL_UGUALE = 1
        OL_MAGGIORE = 2
        OL_MAGGIORE_UGUALE = 3
        OL_MINORE = 4
        OL_MINORE_UGUALE = 5
    End Enum

    Private mID As Integer
    Private mNome As String = ""
    ''' <summary>
    ''' With these defaults a new label uses "=" and no second limit, so until edited it matches
    ''' only the value 0, because the Single limit starts at 0.
    ''' </summary>
    Private mPrimoOperatore As OPERATORE_LABEL = OPERATORE_LABEL.OL_UGUALE
    Private mSecondoOperatore As OPERATORE_LABEL = OPERATORE_LABEL.OL_NO
    Private mPrimoLimite As Single
    Private mSecondoLimite As Single

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property

    Public Property PrimoOperatore() As OPERATORE_LABEL
        Get
            Return mPrimoOperatore
        End Get
        Set(ByVal value As OPERATORE_LABEL)
            mPrimoOperatore = value
        End Set
    End Property

    Public Property SecondoOperatore() As OPERATORE_LABEL
        Get
            Return mSecondoOperatore
        End Get
        Set(ByVal value As OPERATORE_LABEL)
            mSecondoOperatore = value
        End Set
    End Property

    Public Property PrimoLimite() As Single
        Get
            Return mPrimoLimite
        End Get
        Set(ByVal value As Single)
            mPrimoLimite = value
        End Set
    End Property

    Public Property SecondoLimite() As Single
        Get
            Return mSecondoLimite
        End Get
        Set(ByVal value As Single)
            mSecondoLimite = value
        End Set
    End Property

    ''' <summary>
    ''' The key is the ID, so changing ID also changes the key that a keyed list uses to find this
    ''' label.
    ''' </summary>
    Public ReadOnly Property Key() As Integer Implements IMyCollObj(Of Integer).Key
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' Every field is a value type, an enum or an immutable string, so editing the clone never
    ''' alters the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

    ''' <summary>
    ''' OL_NO maps to an empty string, so a label with no second limit shows a blank operator.
    ''' </summary>
    Public Shared Function StringaOperatore(ByVal Op As OPERATORE_LABEL) As String
        Select Case Op
            Case OPERATORE_LABEL.OL_UGUALE : Return "="
            Case OPERATORE_LABEL.OL_MAGGIORE : Return ">"
            Case OPERATORE_LABEL.OL_MAGGIORE_UGUALE : Return ">="
            Case OPERATORE_LABEL.OL_MINORE : Return "<"
            Case OPERATORE_LABEL.OL_MINORE_UGUALE : Return "<="
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' For example, "&gt;=" 10 with "&lt;" 20 accepts 15 and 10 but rejects 20, because
    ''' Verifica("&lt;", 20, 20) is False.
    ''' </summary>
    Public Function IsLabel(ByVal MyVal As Single) As Boolean
        Return Verifica(mPrimoOperatore, MyVal, mPrimoLimite) AndAlso _
               (mSecondoOperatore = OPERATORE_LABEL.OL_NO OrElse Verifica(mSecondoOperatore, MyVal, mSecondoLimite))
    End Function

    ''' <summary>
    ''' True when some value would satisfy both this label and Etichetta.
    ''' </summary>
    Public Function IsLabel(ByVal Etichetta As cCustomLabel) As Boolean
        Dim lo1, hi1, lo2, hi2 As Single
        Dim loIn1, hiIn1, loIn2, hiIn2 As Boolean
        Intervallo(lo1, loIn1, hi1, hiIn1)
        Etichetta.Intervallo(lo2, loIn2, hi2, hiIn2)
        ' the overlap runs from the higher lower end to the lower upper end
        Dim lo As Single = Math.Max(lo1, lo2)
        Dim hi As Single = Math.Min(hi1, hi2)
        ' An end is included only if every label that supplies it includes it. For [10,20) against
        ' [20,30], lo is 20 and is included, but hi 20 comes from the first label, which excludes
        ' it.
        Dim loIn As Boolean = (lo1 <> lo OrElse loIn1) AndAlso (lo2 <> lo OrElse loIn2)
        Dim hiIn As Boolean = (hi1 <> hi OrElse hiIn1) AndAlso (hi2 <> hi OrElse hiIn2)
        ' When lo equals hi, the labels share a single point, which counts only if both ends are
        ' closed. So [10,20) and [20,30] give False.
        Return lo < hi OrElse (lo = hi AndAlso loIn AndAlso hiIn)
    End Function

    ''' <summary>
    ''' The test compares Single values exactly, so "=" matches only the same stored value.
    ''' </summary>
    Private Shared Function Verifica(ByVal Op As OPERATORE_LABEL, ByVal MyVal As Single, ByVal Limite As Single) As Boolean
        Select Case Op
            Case OPERATORE_LABEL.OL_UGUALE : Return MyVal = Limite
            Case OPERATORE_LABEL.OL_MAGGIORE : Return MyVal > Limite
            Case OPERATORE_LABEL.OL_MAGGIORE_UGUALE : Return MyVal >= Limite
            Case OPERATORE_LABEL.OL_MINORE : Return MyVal < Limite
            Case OPERATORE_LABEL.OL_MINORE_UGUALE : Return MyVal <= Limite
            Case Else : Return False
        End Select
    End Function

    ' The values the label covers, as an interval with open or closed ends.
    Private Sub Intervallo(ByRef lo As Single, ByRef loIn As Boolean, ByRef hi As Single, ByRef hiIn As Boolean)
        ' The interval starts open and unbounded at both ends, so an operator that sets no limit
        ' leaves that side unbounded.
        lo = Single.NegativeInfinity : hi = Single.PositiveInfinity
        loIn = False : hiIn = False
        Select Case mPrimoOperatore
            Case OPERATORE_LABEL.OL_UGUALE
                ' "=" gives the closed point [L, L] and returns before the second operator is
                ' read.
                lo = mPrimoLimite : hi = mPrimoLimite : loIn = True : hiIn = True
                Return
            Case OPERATORE_LABEL.OL_MAGGIORE : lo = mPrimoLimite
            Case OPERATORE_LABEL.OL_MAGGIORE_UGUALE : lo = mPrimoLimite : loIn = True
        End Select
        ' The second operator only sets the upper end. For example, ">=" 10 with "<" 20 gives lo
        ' 10 (closed) and hi 20 (open).
        Select Case mSecondoOperatore
            Case OPERATORE_LABEL.OL_MINORE : hi = mSecondoLimite
            Case OPERATORE_LABEL.OL_MINORE_UGUALE : hi = mSecondoLimite : hiIn = True
        End Select
    End Sub
End Class
