Imports ConfigurazioneCanali

''' <summary>
''' One action to carry out for an alarm event: queued by cGestioneAllarmi (CodaAzioni), kept in
''' the Azioni table for a retry, and run by the main program.
''' </summary>
<Serializable()> Public Class cEventoAzione
    Private mIDIng As String
    Private mAllarme As cIngresso.TIPO_ALLARME
    Private mAzione As cIngresso.TIPO_ATTIVITA
    Private mIDUscita As String = ""
    Private mValore As Single
    Private mDescrizione As String = ""
    Private mTempo As Date
    Private mTipo As String = ""

    Public Property IDIng() As String
        Get
            Return mIDIng
        End Get
        Set(ByVal value As String)
            mIDIng = value
        End Set
    End Property
    Public Property Allarme() As cIngresso.TIPO_ALLARME
        Get
            Return mAllarme
        End Get
        Set(ByVal value As cIngresso.TIPO_ALLARME)
            mAllarme = value
        End Set
    End Property
    Public Property Azione() As cIngresso.TIPO_ATTIVITA
        Get
            Return mAzione
        End Get
        Set(ByVal value As cIngresso.TIPO_ATTIVITA)
            mAzione = value
        End Set
    End Property
    Public Property IDUscita() As String
        Get
            Return mIDUscita
        End Get
        Set(ByVal value As String)
            mIDUscita = value
        End Set
    End Property
    Public Property Valore() As Single
        Get
            Return mValore
        End Get
        Set(ByVal value As Single)
            mValore = value
        End Set
    End Property
    Public Property Descrizione() As String
        Get
            Return mDescrizione
        End Get
        Set(ByVal value As String)
            mDescrizione = value
        End Set
    End Property
    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal value As Date)
            mTempo = value
        End Set
    End Property
    ''' <summary>
    ''' "Inizio", "Fine", "Acc & Fine", "Fine Relé", "Rip" or "Acc" (cGestioneAllarmi.mTipoStr).
    ''' </summary>
    Public Property Tipo() As String
        Get
            Return mTipo
        End Get
        Set(ByVal value As String)
            mTipo = value
        End Set
    End Property
End Class

''' <summary>
''' The alarm state of one input, as raised by cGestioneAllarmi.AllarmeIngresso.
''' </summary>
Public Class cEventoAllarme
    Private mIDIng As String
    Private mAll As Boolean
    Public Property IDIng() As String
        Get
            Return mIDIng
        End Get
        Set(ByVal value As String)
            mIDIng = value
        End Set
    End Property
    Public Property All() As Boolean
        Get
            Return mAll
        End Get
        Set(ByVal value As Boolean)
            mAll = value
        End Set
    End Property
End Class
