Imports ConfigurazioneCanali
Imports StruttureDati
Imports ClassiBase

'classe per salvare dati ingresso
<Serializable> Public Class cSalvaIng
    Implements IMyCollObj(Of String)

    Dim mID As String 'ID dell'ingresso
    Dim mAbilitato As Boolean 'Ingresso abilitato
    Dim mTipoIngresso As cIngresso.TIPO_INGRESSO 'tipo di ingresso DIG o ANA
    ''' <summary>
    ''' Single keeps only about 7 significant digits: 1234567.891 is stored as 1234567.875, so
    ''' showing more decimals than the value can carry gives wrong digits.
    ''' </summary>
    Dim mAnalogValue As Single 'Valore ritornato 
    ''' <summary>
    ''' Byte holds only 0 to 255.
    ''' </summary>
    Dim mDigitalValue As Byte 'Valore ritornato 
    Dim mTempo As Date 'istante del prelievo della misura
    Dim mStatoCom As Integer = 1 'stato della comunicazione con l'ingresso
    Dim mUnitaMisura As String 'unita' di misura
    Dim mTempoCampionamento As Integer 'tempo del campionamento
    Dim mTempoCampionamentoVecchio As Integer 'tempo del campionamento minore di un secondo precedentamente salvato nel file (il file non salva i secondi espressi con millesimi di secondo)
    Dim mDataLogger As Boolean = False 'se true memorizza pacchetto su flash in modo continuo
    Dim mDecimali As Byte 'Numero di cifre decimali della misura
    Dim mNumBlocco As Integer = 0 'Numero di blocchi del dataloggar gia salvati
    Dim mNumMisura As Integer = 0
    Dim mTempoInizio As Date 'Data e ora di inizio prelievo dati analizzatore
    Dim mNuovo As Boolean = True 'Blocco nuovo non ancora aperta...deve scrivere intestazione
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so blocks can be queued on a new input without
    ''' creating the list first.
    ''' </summary>
    Dim mCoda As List(Of StruttureDati.Datalogger.DLBlock) = New List(Of StruttureDati.Datalogger.DLBlock)
    Public MyMutex As New Threading.Mutex
    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property
    ''' <summary>
    ''' The collection key is the ID itself, so both always return the same value and changing ID
    ''' changes the key.
    ''' </summary>
    Public ReadOnly Property Key() As String Implements IMyCollObj(Of String).Key
        Get
            Return mID
        End Get
    End Property
    Function Clone() As cSalvaIng
        Return CloneObject(Me)
    End Function
    ''' <summary>
    ''' ICloneable reaches this class through IMyCollObj. It is kept private so callers use the
    ''' typed Clone, which this just forwards to.
    ''' </summary>
    Private Function MyClone() As Object Implements System.ICloneable.Clone
        Return Me.Clone
    End Function
    'ABILITATO-DISABILITATO
    Public Property Abilitato() As Boolean
        Get
            Return mAbilitato
        End Get
        Set(ByVal Value As Boolean)
            mAbilitato = Value
        End Set
    End Property

    'Tipo INGRESSO
    Public Property TipoIngresso() As cIngresso.TIPO_INGRESSO
        Get
            Return mTipoIngresso
        End Get
        Set(ByVal Value As cIngresso.TIPO_INGRESSO)
            mTipoIngresso = Value
        End Set
    End Property

    'valore analogico
    Public Property AnalogValue() As Single
        Get
            Return mAnalogValue
        End Get
        Set(ByVal Value As Single)
            mAnalogValue = Value
        End Set
    End Property
    'valore digitale
    Public Property DigitalValue() As Byte
        Get
            Return mDigitalValue
        End Get
        Set(ByVal Value As Byte)
            mDigitalValue = Value
        End Set
    End Property

    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal Value As Date)
            mTempo = Value
        End Set
    End Property
    Public Property StatoCom() As Integer
        Get
            Return mStatoCom
        End Get
        Set(ByVal Value As Integer)
            mStatoCom = Value

        End Set
    End Property
    Public Property UnitaMisura() As String
        Get
            Return mUnitaMisura
        End Get
        Set(ByVal Value As String)
            mUnitaMisura = Value
        End Set
    End Property
    Public Property TempoCampionamento() As Integer
        Get
            Return mTempoCampionamento
        End Get
        Set(ByVal Value As Integer)
            mTempoCampionamento = Value
        End Set
    End Property
    Public Property TempoCampionamentoVecchio() As Integer
        Get
            Return mTempoCampionamentoVecchio
        End Get
        Set(ByVal Value As Integer)
            mTempoCampionamentoVecchio = Value
        End Set
    End Property

    Public Property DataLogger() As Boolean
        Get
            Return mDataLogger
        End Get
        Set(ByVal Value As Boolean)
            mDataLogger = Value
        End Set
    End Property

    Public Property NumBlocco() As Integer
        Get
            Return mNumBlocco
        End Get
        Set(ByVal Value As Integer)
            mNumBlocco = Value
        End Set
    End Property
    Public Property NumMisura() As Integer
        Get
            Return mNumMisura
        End Get
        Set(ByVal Value As Integer)
            mNumMisura = Value
        End Set
    End Property
    Public Property TempoInizio() As Date
        Get
            Return mTempoInizio
        End Get
        Set(ByVal Value As Date)
            mTempoInizio = Value
        End Set
    End Property
    Public Property Nuovo() As Boolean
        Get
            Return mNuovo
        End Get
        Set(ByVal Value As Boolean)
            mNuovo = Value
        End Set
    End Property
    Public Property Decimali() As Byte
        Get
            Return mDecimali
        End Get
        Set(ByVal Value As Byte)
            mDecimali = Value
        End Set
    End Property
    Public Property Coda() As List(Of StruttureDati.Datalogger.DLBlock)
        Get
            ' Returns the live list, not a copy, so any change a caller makes goes straight into
            ' this input's queue.
            Return mCoda
        End Get
        Set(ByVal value As List(Of StruttureDati.Datalogger.DLBlock))
            ' Replaces the whole list. Anyone still holding the old list keeps writing to a list
            ' this object no longer sees, and assigning Nothing makes Coda return Nothing.
            mCoda = value
        End Set
    End Property
End Class
