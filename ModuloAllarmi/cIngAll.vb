Imports ClassiBase
Imports ConfigurazioneCanali.cIngresso
''' <summary>
''' Holds the live reading and per-slot alarm state of one input. The measured value, time and
''' communication result are kept alongside parallel arrays, one entry per alarm slot, for
''' configuration, timing, silencing and the active-alarm record. The object is found in its
''' collection by ID, through Key.
''' </summary>
<Serializable()> Public Class cIngAll
    Implements ClassiBase.IMyCollObj(Of String)


    ''' <summary>
    ''' ID and Key both return this field, so changing ID also changes the key the object is found
    ''' under.
    ''' </summary>
    Private mID As String

    'proprietà trasferite da cIngresso
    Private mTipoIngresso As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO

    'proprietà trasferite da cVariabile
    Private mAnalogValue As Single
    Private mDigitalValue As Byte
    Private mTempo As Date
    Private mComResult As Integer
    ''' <summary>
    ''' Set to True by the AnalogValue, DigitalValue and ComResult setters and by both accessors of
    ''' Coda. Within this class only the constructor sets it back to False.
    ''' </summary>
    Private mActive As Boolean 'dirty
    Private mEvaluated As Boolean

    'proprietà dei 5 allarmi mantenute in cIngAll 
    Private mAbilitato As Boolean
    Private mDataLogger As Boolean = False
    ''' <summary>
    ''' A VB array declared with 5 has indices 0 to 5, six entries. The same holds for the other
    ''' per-slot arrays, except mSetPoint.
    ''' </summary>
    Private mAllarme(5) As ConfigurazioneCanali.cIngresso.TIPO_ALLARME
    ''' <summary>
    ''' Declared with 4, so only indices 0 to 4 exist. SetPoint(5) throws IndexOutOfRangeException,
    ''' while the other indexed properties accept 5.
    ''' </summary>
    Private mSetPoint(4) As Single
    Private mRitardo(5) As Integer

    ''' <summary>
    ''' The constructor sets slots 0 to 4 of mUltimoInvio, mUltimoInizio and mInizio to construction
    ''' time. Slot 5 keeps the Date default.
    ''' </summary>
    Private mUltimoInvio(5) As DateTime
    Private mUltimoInizio(5) As DateTime
    Private mUltimoValore(5) As Single


    Private mCriticita(5) As Short
    Private mInizio(5) As Date
    Private mIniziato(5) As Boolean
    ''' <summary>
    ''' Each slot pairs an activity type with an output string, twice: Attivita1 with Uscita1, and
    ''' Attivita2 with Uscita2. The constructor leaves the string arrays at Nothing.
    ''' </summary>
    Private mAttivita1(5) As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA
    Private mUscita1(5) As String
    Private mAttivita2(5) As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA
    Private mUscita2(5) As String
    ''' <summary>
    ''' Starts as False for slots 0 to 4, while mTacitato starts as True for the same slots.
    ''' </summary>
    Private mTacita(5) As Boolean
    Private mTacitato(5) As Boolean

    'IDAll è l'ID nella tabella AllarmiAttivi
    Private mIDAll(5) As Integer
    ''' <summary>
    ''' Exposed through the Default property AllAtt, so obj(i) reads or writes this array.
    ''' </summary>
    Private mAllAtt(5) As Boolean

    ''' <summary>
    ''' A fresh list is created per instance. The Coda setter replaces the reference rather than
    ''' copying items into it.
    ''' </summary>
    Private mCoda As New List(Of StruttureDati.Datalogger.DLBlock)

    Private mErrNum As Integer
    Private mErrDescr As String

    Public Property Abilitato() As Boolean
        Get
            Return mAbilitato
        End Get
        Set(ByVal value As Boolean)
            mAbilitato = value
        End Set
    End Property
    Public Property DataLogger() As Boolean
        Get
            Return mDataLogger
        End Get
        Set(ByVal value As Boolean)
            mDataLogger = value
        End Set
    End Property

    ''' <summary>
    ''' Because AllAtt is the default property, item(i) on a cIngAll means AllAtt(i).
    ''' </summary>
    Default Public Property AllAtt(ByVal index As Integer) As Boolean
        Get
            Return mAllAtt(index)
        End Get
        Set(ByVal value As Boolean)
            mAllAtt(index) = value
        End Set
    End Property

    Public Property IDAll(ByVal index As Integer) As Integer
        Get
            Return mIDAll(index)
        End Get
        Set(ByVal value As Integer)
            mIDAll(index) = value
        End Set
    End Property


    ''' <summary>
    ''' There is no setter. The flag only becomes True through the value setters and Coda, never
    ''' from outside.
    ''' </summary>
    Public ReadOnly Property Active() As Boolean
        Get
            Return mActive
        End Get
    End Property

    Public Property Tacita(ByVal index As Integer) As Boolean
        Get
            Return mTacita(index)
        End Get
        Set(ByVal value As Boolean)
            mTacita(index) = value
        End Set
    End Property

    Public Property Tacitato(ByVal index As Integer) As Boolean
        Get
            Return mTacitato(index)
        End Get
        Set(ByVal value As Boolean)
            mTacitato(index) = value
        End Set
    End Property

    Public Property AnalogValue() As Single
        Get
            Return mAnalogValue
        End Get
        Set(ByVal Value As Single)
            mAnalogValue = Value
            ' The flag is raised on every assignment, even when the new value equals the old one.
            mActive = True
        End Set
    End Property
    Public Property DigitalValue() As Byte
        Get
            Return mDigitalValue
        End Get
        Set(ByVal Value As Byte)
            mDigitalValue = Value
            mActive = True
        End Set
    End Property
    ''' <summary>
    ''' Unlike the value setters, assigning Tempo does not set mActive.
    ''' </summary>
    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal Value As Date)
            mTempo = Value
        End Set
    End Property
    Public Property ComResult() As Integer
        Get
            Return mComResult
        End Get
        Set(ByVal Value As Integer)
            mComResult = Value
            mActive = True
        End Set
    End Property

    Public Property Allarme(ByVal index As Integer) As ConfigurazioneCanali.cIngresso.TIPO_ALLARME
        Get
            Return mAllarme(index)
        End Get
        Set(ByVal value As ConfigurazioneCanali.cIngresso.TIPO_ALLARME)
            mAllarme(index) = value
        End Set
    End Property

    Public Property SetPoint(ByVal index As Integer) As Single
        Get
            Return mSetPoint(index)
        End Get
        Set(ByVal value As Single)
            mSetPoint(index) = value
        End Set
    End Property

    Public Property Ritardo(ByVal index As Integer) As Integer
        Get
            Return mRitardo(index)
        End Get
        Set(ByVal value As Integer)
            mRitardo(index) = value
        End Set
    End Property

    Public Property UltimoInizio(ByVal index As Integer) As Date
        Get
            Return mUltimoInizio(index)
        End Get
        Set(ByVal value As Date)
            mUltimoInizio(index) = value
        End Set
    End Property

    Public Property UltimoValore(ByVal index As Integer) As Single
        Get
            Return mUltimoValore(index)
        End Get
        Set(ByVal value As Single)
            mUltimoValore(index) = value
        End Set
    End Property

    Public Property UltimoInvio(ByVal index As Integer) As Date
        Get
            Return mUltimoInvio(index)
        End Get
        Set(ByVal value As Date)
            mUltimoInvio(index) = value
        End Set
    End Property

    Public Property Criticita(ByVal index As Integer) As Short
        Get
            Return mCriticita(index)
        End Get
        Set(ByVal value As Short)
            mCriticita(index) = value
        End Set
    End Property

    Public Property Inizio(ByVal index As Integer) As Date
        Get
            Return mInizio(index)
        End Get
        Set(ByVal value As Date)
            mInizio(index) = value
        End Set
    End Property

    Public Property Iniziato(ByVal index As Integer) As Boolean
        Get
            Return mIniziato(index)
        End Get
        Set(ByVal value As Boolean)
            mIniziato(index) = value
        End Set
    End Property

    Public Property Attivita2(ByVal index As Integer) As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA
        Get
            Return mAttivita2(index)
        End Get
        Set(ByVal value As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA)
            mAttivita2(index) = value
        End Set
    End Property

    Public Property Uscita1(ByVal index As Integer) As String
        Get
            Return mUscita1(index)
        End Get
        Set(ByVal value As String)
            mUscita1(index) = value
        End Set
    End Property

    Public Property Uscita2(ByVal index As Integer) As String
        Get
            Return mUscita2(index)
        End Get
        Set(ByVal value As String)
            mUscita2(index) = value
        End Set
    End Property

    Public Property Attivita1(ByVal index As Integer) As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA
        Get
            Return mAttivita1(index)
        End Get
        Set(ByVal value As ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA)
            mAttivita1(index) = value
        End Set
    End Property


    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property
    Public Property TipoIngresso() As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO
        Get
            Return mTipoIngresso
        End Get
        Set(ByVal Value As ConfigurazioneCanali.cIngresso.TIPO_INGRESSO)
            mTipoIngresso = Value
        End Set
    End Property

    Public Property Coda() As List(Of StruttureDati.Datalogger.DLBlock)
        Get
            ' Reading the queue marks the object active, because the returned list can be changed
            ' by the caller.
            mActive = True
            Return mCoda
        End Get
        Set(ByVal value As List(Of StruttureDati.Datalogger.DLBlock))
            mCoda = value
            mActive = True
        End Set
    End Property


    ''Property specifiche dell'oggetto
    Public Property ErrNum() As Integer
        Get
            Return mErrNum
        End Get
        Set(ByVal Value As Integer)
            mErrNum = Value
        End Set
    End Property

    Public Property ErrDescr() As String
        Get
            ' Assigning to the property name sets its return value, so this returns mErrDescr.
            ErrDescr = mErrDescr
        End Get
        Set(ByVal Value As String)
            mErrDescr = Value
        End Set
    End Property

    'Proprieta che devono essere implementate
    Public ReadOnly Property Key() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Return mID
        End Get
    End Property

    ''Costruttore della classe
    Public Sub New()
        ' Five slots, 0 to 4, are initialised here. Slot 5 of the six-entry arrays keeps the type
        ' defaults: False, 0, Nothing or the minimum Date.
        Dim i As Integer
        mActive = False
        mAnalogValue = 0
        mDigitalValue = 0
        mTempo = Now
        ' ComResult starts at 1, while both readings start at 0.
        mComResult = 1
        mErrNum = 0
        For i = 0 To 4
            mIniziato(i) = False
            mUltimoInvio(i) = Now
            mUltimoInizio(i) = Now
            mInizio(i) = Now
            mTacita(i) = False
            ' Every initialised slot starts with Tacitato True and Tacita False.
            mTacitato(i) = True
            mIDAll(i) = 0
            mAllAtt(i) = False
        Next
        ' Slot 4 is given the Errore_Com alarm type. The other slots keep the enum's default value
        ' until Allarme(index) is set.
        mAllarme(4) = TIPO_ALLARME.Errore_Com
    End Sub

    Public Function Clone() As cIngAll
        ' Delegates to ClassiBase.GlobalFunctions.CloneObject, typed as cIngAll.
        Clone = ClassiBase.GlobalFunctions.CloneObject(Of cIngAll)(Me)
    End Function
    ''' <summary>
    ''' Forwards to the typed Clone, so both entry points return the same kind of object.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function
End Class
