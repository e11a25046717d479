''' <summary>
''' One input as configured in ConfCanali. Slots 0 to 3 hold the value alarms (digital inputs
''' use 0 and 1), slot 4 the communication alarm, whose type is always Errore_Com.
''' </summary>
<Serializable()> _
Public Class cIngresso
    Inherits cSonda

    ''' <summary>
    ''' VerificaSoglie tells the input type apart through TipoIngresso; only DIGITALE changes which
    ''' slots and types are accepted.
    ''' </summary>
    Public Enum TIPO_INGRESSO
        ANALOGICO = 0
        DIGITALE = 1
        FORMULA = 2
        TOTALIZZATORE = 3
    End Enum

    ''' <summary>
    ''' The numbers are saved as TinyInt. They also index the codes in VariabiliGlobali, so HI is
    ''' "H", Hi_Pre "HH", LO "L", Lo_Pre "LL" and Errore_Com "C". Reordering members changes both
    ''' the stored data and the codes.
    ''' </summary>
    Public Enum TIPO_ALLARME
        NONE = 0
        HI = 1
        Hi_Pre = 2
        LO = 3
        Lo_Pre = 4
        Errore_Com = 5
    End Enum

    ''' <summary>
    ''' Values up to ECC_SET are the per-alarm actions; the rest are the actions the main
    ''' program queues and dispatches. Stored as TinyInt.
    ''' </summary>
    Public Enum TIPO_ATTIVITA
        ''' <summary>
        ''' Each value indexes the texts in VariabiliGlobali by position. A new member needs a text
        ''' at the same position, otherwise StringaTipoAttività returns the member name.
        ''' </summary>
        NESSUNA = 0
        ALLARME
        ALLARME_AUDIO
        BYPASS_AUDIO
        ECC_RELE
        ECC_RELE_AUDIO
        ECC_RELE2
        ECC_SET
        MAIL
        SMS
        MAIL_USCITA
        SMS_USCITA
        SONORO
        COMANDO_DISPOSITIVO
        COMANDO_GRUPPO_DISPOSITIVI
        COMANDO_USCITA
        ACCENDI
        SPEGNI
        PULSE
        INVIO_STATO_EMAIL
        INVIO_STATO_SMS
        INVIO_STATO_BLOG
        AVVISO_MANUTENZIONE_MAIL
        AVVISO_MANUTENZIONE_SMS
        RESET_TOTALIZZATORE
    End Enum

    ''' <summary>
    ''' This sets the size of every per-slot array and the CC_ column sets 1 to 5 read and written
    ''' by cConfCanali. The literal arrays mUscita1 and mUscita2 hold five entries and must match
    ''' it.
    ''' </summary>
    Public Const NUM_ALLARMI As Integer = 5
    ''' <summary>
    ''' This sets the webcam column sets 1 and 2. The literal webcam arrays hold two entries each
    ''' and must match it.
    ''' </summary>
    Public Const NUM_WEBCAM As Integer = 2

    Private mUM As String = ""
    ''' <summary>
    ''' A new input starts with 1 decimal and a 60-second sampling time.
    ''' </summary>
    Private mDecimali As Integer = 1
    Private mTempoCampionamento As Integer = 60
    Private mDataLogger As Boolean
    Private mFormula As String = ""
    Private mSorgente As String = ""
    Private mProcedura As String = ""
    Private mImmagine As String = ""
    Private mVarie As String = ""
    ''' <summary>
    ''' Each input gets its own list. RiempiCampi replaces it only when CC_Etichette is not NULL.
    ''' </summary>
    Private mListaEtichette As New ClassiBase.cListaLabel
    ''' <summary>
    ''' These arrays start at zero, which is NONE, NESSUNA, NO_WEBCAM and a 0 set point for every
    ''' slot.
    ''' </summary>
    Private mAllarme(NUM_ALLARMI - 1) As TIPO_ALLARME
    Private mSetPoint(NUM_ALLARMI - 1) As Single
    Private mRitardo(NUM_ALLARMI - 1) As Integer
    Private mCriticita(NUM_ALLARMI - 1) As Short
    Private mAttivita1(NUM_ALLARMI - 1) As TIPO_ATTIVITA
    Private mAttivita2(NUM_ALLARMI - 1) As TIPO_ATTIVITA
    Private mUscita1() As String = {"", "", "", "", ""}
    Private mUscita2() As String = {"", "", "", "", ""}
    Private mWebCamStato(NUM_WEBCAM - 1) As VariabiliGlobali.TIPO_WEBCAM
    Private mWebCamDevice() As String = {"", ""}
    ''' <summary>
    ''' A new webcam defaults to one frame per 1000 ms.
    ''' </summary>
    Private mWebCamRate() As Integer = {1000, 1000}
    Private mWebCamImageUri() As String = {"", ""}
    Private mWebCamCredenziali(NUM_WEBCAM - 1) As Boolean
    Private mWebCamUserName() As String = {"", ""}
    Private mWebCamPassword() As String = {"", ""}
    Private mWebCamDomain() As String = {"", ""}

    Public Sub New()
        ' Slot 4 is typed here once. RiempiCampi and CompilaParametri skip type and set point for
        ' slot 4, so it is never overwritten from the database.
        mAllarme(4) = TIPO_ALLARME.Errore_Com
    End Sub

    Public Property UM() As String
        Get
            Return mUM
        End Get
        Set(ByVal value As String)
            mUM = value
        End Set
    End Property
    Public Property Decimali() As Integer
        Get
            Return mDecimali
        End Get
        Set(ByVal value As Integer)
            mDecimali = value
        End Set
    End Property
    ''' <summary>
    ''' Seconds between two samples.
    ''' </summary>
    Public Property TempoCampionamento() As Integer
        Get
            Return mTempoCampionamento
        End Get
        Set(ByVal value As Integer)
            mTempoCampionamento = value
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
    ''' For FORMULA inputs: an expression over other inputs' IDs, replaced by their values.
    ''' </summary>
    Public Property Formula() As String
        Get
            Return mFormula
        End Get
        Set(ByVal value As String)
            mFormula = value
        End Set
    End Property
    ''' <summary>
    ''' For TOTALIZZATORE inputs: the ID of the input whose values are summed.
    ''' </summary>
    Public Property Sorgente() As String
        Get
            Return mSorgente
        End Get
        Set(ByVal value As String)
            mSorgente = value
        End Set
    End Property
    Public Property Procedura() As String
        Get
            Return mProcedura
        End Get
        Set(ByVal value As String)
            mProcedura = value
        End Set
    End Property
    Public Property Immagine() As String
        Get
            Return mImmagine
        End Get
        Set(ByVal value As String)
            mImmagine = value
        End Set
    End Property
    Public Property Varie() As String
        Get
            Return mVarie
        End Get
        Set(ByVal value As String)
            mVarie = value
        End Set
    End Property
    Public Property ListaEtichette() As ClassiBase.cListaLabel
        Get
            Return mListaEtichette
        End Get
        Set(ByVal value As ClassiBase.cListaLabel)
            mListaEtichette = value
        End Set
    End Property
    ''' <summary>
    ''' The indexed properties do no range check; an index outside 0 to NUM_ALLARMI-1 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Property Allarme(ByVal index As Integer) As TIPO_ALLARME
        Get
            Return mAllarme(index)
        End Get
        Set(ByVal value As TIPO_ALLARME)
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
    ''' <summary>
    ''' Seconds the condition must last before the alarm starts.
    ''' </summary>
    Public Property Ritardo(ByVal index As Integer) As Integer
        Get
            Return mRitardo(index)
        End Get
        Set(ByVal value As Integer)
            mRitardo(index) = value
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
    Public Property Attivita1(ByVal index As Integer) As TIPO_ATTIVITA
        Get
            Return mAttivita1(index)
        End Get
        Set(ByVal value As TIPO_ATTIVITA)
            mAttivita1(index) = value
        End Set
    End Property
    Public Property Attivita2(ByVal index As Integer) As TIPO_ATTIVITA
        Get
            Return mAttivita2(index)
        End Get
        Set(ByVal value As TIPO_ATTIVITA)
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
    ''' <summary>
    ''' An index outside 0 to NUM_WEBCAM-1 throws, as with the alarm slots.
    ''' </summary>
    Public Property WebCamStato(ByVal index As Integer) As VariabiliGlobali.TIPO_WEBCAM
        Get
            Return mWebCamStato(index)
        End Get
        Set(ByVal value As VariabiliGlobali.TIPO_WEBCAM)
            mWebCamStato(index) = value
        End Set
    End Property
    Public Property WebCamDevice(ByVal index As Integer) As String
        Get
            Return mWebCamDevice(index)
        End Get
        Set(ByVal value As String)
            mWebCamDevice(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Milliseconds between two frames.
    ''' </summary>
    Public Property WebCamRate(ByVal index As Integer) As Integer
        Get
            Return mWebCamRate(index)
        End Get
        Set(ByVal value As Integer)
            mWebCamRate(index) = value
        End Set
    End Property
    Public Property WebCamImageUri(ByVal index As Integer) As String
        Get
            Return mWebCamImageUri(index)
        End Get
        Set(ByVal value As String)
            mWebCamImageUri(index) = value
        End Set
    End Property
    Public Property WebCamAbilitaCredenziali(ByVal index As Integer) As Boolean
        Get
            Return mWebCamCredenziali(index)
        End Get
        Set(ByVal value As Boolean)
            mWebCamCredenziali(index) = value
        End Set
    End Property
    Public Property WebCamUserName(ByVal index As Integer) As String
        Get
            Return mWebCamUserName(index)
        End Get
        Set(ByVal value As String)
            mWebCamUserName(index) = value
        End Set
    End Property
    Public Property WebCamPassword(ByVal index As Integer) As String
        Get
            Return mWebCamPassword(index)
        End Get
        Set(ByVal value As String)
            mWebCamPassword(index) = value
        End Set
    End Property
    Public Property WebCamDomain(ByVal index As Integer) As String
        Get
            Return mWebCamDomain(index)
        End Get
        Set(ByVal value As String)
            mWebCamDomain(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Checks the value alarms against each other: a digital input takes only HI or LO in slots
    ''' 0 and 1; on an analog input every HI-side set point must lie above every LO-side one, a
    ''' pre-alarm HI not above its HI and a pre-alarm LO not below its LO. Returns the first
    ''' offending slot, or -1 when all agree.
    ''' </summary>
    Public Function VerificaSoglie() As Integer
        ' A digital input may use slots 0 and 1, an analog one slots 0 to 3. Any non-NONE type
        ' beyond that, or Errore_Com in a value slot, is rejected at once. Slot 4 is never
        ' checked.
        Dim NumSlot As Integer = If(TipoIngresso = TIPO_INGRESSO.DIGITALE, 2, 4)
        For i As Integer = 0 To 3
            Dim a As TIPO_ALLARME = mAllarme(i)
            If a = TIPO_ALLARME.NONE Then Continue For
            If i >= NumSlot Or a = TIPO_ALLARME.Errore_Com Then Return i
            If TipoIngresso = TIPO_INGRESSO.DIGITALE Then
                If a <> TIPO_ALLARME.HI And a <> TIPO_ALLARME.LO Then Return i
                Continue For
            End If
            ' Each pair is tested from the HI side, so a HI-below-LO conflict is reported at the
            ' HI-side slot. Equal set points also fail. Example: slot 0 HI 80, slot 1 Hi_Pre 70,
            ' slot 2 LO 75. Slot 0 passes, since 80 is above 75. Slot 1 fails, since 70 is not
            ' above 75, so 1 is returned.
            For j As Integer = 0 To 3
                Dim b As TIPO_ALLARME = mAllarme(j)
                If j = i Or b = TIPO_ALLARME.NONE Or b = TIPO_ALLARME.Errore_Com Then Continue For
                If LatoAlto(a) And Not LatoAlto(b) And mSetPoint(i) <= mSetPoint(j) Then Return i
                ' A pre-alarm may equal its alarm but not pass it. Hi_Pre 85 against HI 80 fails,
                ' and Lo_Pre 15 against LO 20 fails too.
                If a = TIPO_ALLARME.Hi_Pre And b = TIPO_ALLARME.HI And mSetPoint(i) > mSetPoint(j) Then Return i
                If a = TIPO_ALLARME.Lo_Pre And b = TIPO_ALLARME.LO And mSetPoint(i) < mSetPoint(j) Then Return i
            Next
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Hi_Pre counts as HI side, so it too must lie above every LO and Lo_Pre set point.
    ''' </summary>
    Private Shared Function LatoAlto(ByVal a As TIPO_ALLARME) As Boolean
        Return a = TIPO_ALLARME.HI Or a = TIPO_ALLARME.Hi_Pre
    End Function

    Public Overrides Function CloneMe() As Object
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

End Class
