Imports ConfigurazioneCanali

''' <summary>
''' One alarm row of AllarmiAttivi or StoricoAllarmi. A time never set is Date.MinValue.
''' </summary>
<Serializable()> Public Class cAllarme
    Implements ClassiBase.IMyCollObj(Of Integer)

    ''' <summary>
    ''' Key returns this same value, so the alarm number doubles as the object's key in a keyed
    ''' collection.
    ''' </summary>
    Private mID As Integer
    ''' <summary>
    ''' A Date field starts at Date.MinValue, so a new instance begins with all three times unset.
    ''' </summary>
    Private mTempoInizio As Date
    ''' <summary>
    ''' The string fields start as "" rather than Nothing, so a new row's text properties can be
    ''' read or compared without a null check.
    ''' </summary>
    Private mIngresso As String = ""
    Private mTipoAllarme As cIngresso.TIPO_ALLARME
    Private mTempoAccettazione As Date
    Private mTempoFine As Date
    Private mCodice As Integer
    Private mErrDescr As String = ""
    Private mUtente As String = ""
    Private mNote As String = ""

    ''' <summary>
    ''' The setters store what they are given with no checks, so nothing here keeps the start,
    ''' acknowledgement and end times in order.
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property
    Public Property TempoInizio() As Date
        Get
            Return mTempoInizio
        End Get
        Set(ByVal value As Date)
            mTempoInizio = value
        End Set
    End Property
    Public Property Ingresso() As String
        Get
            Return mIngresso
        End Get
        Set(ByVal value As String)
            mIngresso = value
        End Set
    End Property
    Public Property TipoAllarme() As cIngresso.TIPO_ALLARME
        Get
            Return mTipoAllarme
        End Get
        Set(ByVal value As cIngresso.TIPO_ALLARME)
            mTipoAllarme = value
        End Set
    End Property
    Public Property TempoAccettazione() As Date
        Get
            Return mTempoAccettazione
        End Get
        Set(ByVal value As Date)
            mTempoAccettazione = value
        End Set
    End Property
    Public Property TempoFine() As Date
        Get
            Return mTempoFine
        End Get
        Set(ByVal value As Date)
            mTempoFine = value
        End Set
    End Property
    Public Property Codice() As Integer
        Get
            Return mCodice
        End Get
        Set(ByVal value As Integer)
            mCodice = value
        End Set
    End Property
    Public Property ErrDescr() As String
        Get
            Return mErrDescr
        End Get
        Set(ByVal value As String)
            mErrDescr = value
        End Set
    End Property
    Public Property Utente() As String
        Get
            Return mUtente
        End Get
        Set(ByVal value As String)
            mUtente = value
        End Set
    End Property
    Public Property Note() As String
        Get
            Return mNote
        End Get
        Set(ByVal value As String)
            mNote = value
        End Set
    End Property

    ''' <summary>
    ''' Key is read-only and mirrors ID, so assigning ID also changes the key.
    ''' </summary>
    Public ReadOnly Property Key() As Integer Implements ClassiBase.IMyCollObj(Of Integer).Key
        Get
            Return mID
        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, but every field is a value type, an enum or an immutable
    ''' String, so the copy shares no mutable state with the original. ICloneable comes in through
    ''' IMyCollObj, the only interface the class lists.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
End Class

''' <summary>
''' One row of the alarm report crAllarmi, as the history grid shows it.
''' </summary>
Public Class cAllarmeStampa
    ''' <summary>
    ''' Every field is a String, so times, type and code stay as text exactly as they were filled
    ''' in, with no conversion back to Date or the enum. Unlike cAllarme, the class has no
    ''' Serializable attribute, no ErrDescr or Note, and no Key.
    ''' </summary>
    Private mID, mTempoInizio, mIngresso, mTipoAllarme, mTempoAccettazione, mTempoFine, mUtente, mCodice As String

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property
    Public Property TempoInizio() As String
        Get
            Return mTempoInizio
        End Get
        Set(ByVal value As String)
            mTempoInizio = value
        End Set
    End Property
    Public Property Ingresso() As String
        Get
            Return mIngresso
        End Get
        Set(ByVal value As String)
            mIngresso = value
        End Set
    End Property
    Public Property TipoAllarme() As String
        Get
            Return mTipoAllarme
        End Get
        Set(ByVal value As String)
            mTipoAllarme = value
        End Set
    End Property
    Public Property TempoAccettazione() As String
        Get
            Return mTempoAccettazione
        End Get
        Set(ByVal value As String)
            mTempoAccettazione = value
        End Set
    End Property
    Public Property TempoFine() As String
        Get
            Return mTempoFine
        End Get
        Set(ByVal value As String)
            mTempoFine = value
        End Set
    End Property
    Public Property Utente() As String
        Get
            Return mUtente
        End Get
        Set(ByVal value As String)
            mUtente = value
        End Set
    End Property
    Public Property Codice() As String
        Get
            Return mCodice
        End Get
        Set(ByVal value As String)
            mCodice = value
        End Set
    End Property
End Class
