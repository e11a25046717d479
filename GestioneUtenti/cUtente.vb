Imports ClassiBase

''' <summary>
''' A user of the recipe system: level, password rules and the groups that decide which recipes it
''' may see, change or delete.
''' </summary>
<Serializable()>
Public Class cUtente
    Inherits cMyCollObjGroup(Of String)

    <Serializable()>
    Enum LIVELLO_UTENTE
        LU_OPERATORE = 1                'Puo selezionare le bocche produzione e lanciare le ricette
        LU_SUPERVISORE = 2              'Puo lanciare anche le ricette di sviluppo
        LU_AMMINISTRATORE = 3           'Può modificare le ricette, le bocche Produzione, lanciare la ricetta di calibrazione e modificare fino al massimo livello gli utenti
        LU_MANUTENTORE = 4              'Può modificare fino al massimo livello gli utenti
        LU_CALIBRATORE = 5              'Può lanciare ricette di calibrazione
        LU_MANUTENTORE_CALIBRATORE = 6  'può avvalersi di tutte le caratteristiche dell'Admin per quanto riguarda Bocche e Ricette ma solo sugli utenti di uguale livello o di livello minore
    End Enum

    Private mID As Short                'Codice Univoco (Foreign key)
    Private mNome As String             'Nome Utente
    ''' <summary>
    ''' Users start as operators unless set otherwise.
    ''' </summary>
    Private mLivello As LIVELLO_UTENTE = LIVELLO_UTENTE.LU_OPERATORE    'Definisce il Livello dell'utente (1=Operatore, 2=Supervisore, 3=Amministratore)
    Private mPassword As String         'Password 
    Private mModificaPrima As Boolean   'Forza il cambio password alla prossima entrata
    Private mIntervalloScadenza As Integer  'Rinnova la password automaticamente ogni tot mesi (pari a 0 manca la validità)
    Private mTempoScadenza As Date          'Relativo al precedente (calcola lui il tempo di scadenza)
    Private mAbilitato As Boolean           'Utente abilitato ad accedere
    Private mModificato As Boolean = False  'Attivazione modificata
    Private mAttivo As Boolean = True
    Private mForzaGruppo As Boolean = False
    Private mGruppoForzato As String

    Public Property ID As Short
        Get
            Return mID
        End Get
        Set(value As Short)
            mID = value
        End Set
    End Property
    Public Property Nome As String
        Get
            Return mNome
        End Get
        Set(value As String)
            mNome = value
        End Set
    End Property
    Public Property Livello As LIVELLO_UTENTE
        Get
            Return mLivello
        End Get
        Set(value As LIVELLO_UTENTE)
            mLivello = value
        End Set
    End Property
    Public Property Password As String
        Get
            Return mPassword
        End Get
        Set(value As String)
            mPassword = value
        End Set
    End Property
    Public Property ModificaPrima As Boolean
        Get
            Return mModificaPrima
        End Get
        Set(value As Boolean)
            mModificaPrima = value
        End Set
    End Property
    Public Property IntervalloScadenza As Integer
        Get
            Return mIntervalloScadenza
        End Get
        Set(value As Integer)
            mIntervalloScadenza = value
        End Set
    End Property
    Public Property TempoScadenza As Date
        Get
            Return mTempoScadenza
        End Get
        Set(value As Date)
            mTempoScadenza = value
        End Set
    End Property
    Public Property Abilitato As Boolean
        Get
            Return mAbilitato
        End Get
        Set(value As Boolean)
            mAbilitato = value
        End Set
    End Property
    Public Property Modificato As Boolean
        Get
            Return mModificato
        End Get
        Set(value As Boolean)
            mModificato = value
        End Set
    End Property
    Public Property Attivo As Boolean
        Get
            Return mAttivo
        End Get
        Set(value As Boolean)
            mAttivo = value
        End Set
    End Property
    Public Property ForzaGruppo As Boolean
        Get
            Return mForzaGruppo
        End Get
        Set(value As Boolean)
            mForzaGruppo = value
        End Set
    End Property
    Public Property GruppoForzato As String
        Get
            Return mGruppoForzato
        End Get
        Set(value As String)
            mGruppoForzato = value
        End Set
    End Property
    ''' <summary>
    ''' Only LU_AMMINISTRATORE counts here. Levels 4 to 6 need group "1" or "2" to see everything.
    ''' </summary>
    Public Function VedeTutto() As Boolean
        'Vede tutte le ricette (sia quelle di produzione che di sviluppo)
        VedeTutto = False
        If mLivello = LIVELLO_UTENTE.LU_AMMINISTRATORE Then Return True
        If mGruppi.Contains("1") Or mGruppi.Contains("2") Then Return True
    End Function

    ''' <summary>
    ''' Rules in order. An administrator always may. Group "1" may edit anything. Group "2" may edit
    ''' anything except objects whose only group is "1". Anyone else may edit objects in group "2",
    ''' or objects sharing a group with the user.
    ''' </summary>
    Public Function PuoModificare(iGruppi As SortedList) As Boolean
        'Ritorna se l'utente può modificare la ricetta
        PuoModificare = False
        'Se Amministratore allora no problem
        If mLivello = LIVELLO_UTENTE.LU_AMMINISTRATORE Then Return True
        'Verifico che gruppi che può modificare
        If mGruppi.Contains("1") Then
            'Documentazione o chiave: può modificare Ricette e bocche associate a tutti i gruppi
            Return True
        ElseIf mGruppi.Contains("2") Then
            ' An object with no groups is editable by a group "2" user.
            If iGruppi.Contains("1") And iGruppi.Count = 1 Then
                'Oggetto con solo chiave: allora non può modificare
                Return False
            Else
                'Oggetto non con sola chiave: può modificare
                Return True
            End If
        Else
            'ultimo caso in cui i miei gruppi non sono n° 1 e 2 
            'Può modificare gruppi che contengono uno dei sui gruppi, ma gruppo "2" è assimilabile all'admin
            '                                               o contenuto nella lista
            If iGruppi.Contains("2") Then
                'Oggetto con chiave: allora puo modificare
                Return True
            ElseIf Appartiene(iGruppi) Then
                'Ricette appartiene ad uno dei gruppi abilitati: allora puo modificare
                Return True
            Else
                'Non appartiene ad uno dei gruppi abilitati: non puo modificare
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rules as PuoModificare. Keep the two in step.
    ''' </summary>
    Public Function PuoEliminare(iGruppi As SortedList) As Boolean
        'Ritorna se l'utente può eliminare la ricetta
        PuoEliminare = False
        'Se Amministratore allora no problem
        If mLivello = LIVELLO_UTENTE.LU_AMMINISTRATORE Then Return True
        'Verifico che gruppi che può modificare
        If mGruppi.Contains("1") Then
            'Documentazione o chiave: può modificare Ricette e bocche associate a tutti i gruppi
            Return True
        ElseIf mGruppi.Contains("2") Then
            If iGruppi.Contains("1") And iGruppi.Count = 1 Then
                'Oggetto con solo chiave: allora non può modificare
                Return False
            Else
                'Oggetto non con sola chiave: può modificare
                Return True
            End If
        Else
            'ultimo caso in cui i miei gruppi non sono n° 1 e 2 
            'Può modificare gruppi che contengono uno dei sui gruppi, ma gruppo "2" è assimilabile all'admin
            '                                               o contenuto nella lista
            If iGruppi.Contains("2") Then
                'Oggetto con chiave: allora puo modificare
                Return True
            ElseIf Appartiene(iGruppi) Then
                'Ricette appartiene ad uno dei gruppi abilitati: allora puo modificare
                Return True
            Else
                'Non appartiene ad uno dei gruppi abilitati: non puo modificare
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' With ForzaGruppo set, only GruppoForzato counts and the user's own groups are ignored.
    ''' GruppoForzato must then be set, since SortedList.Contains throws on Nothing.
    ''' </summary>
    Public Function AppartieneForza(iGruppi As SortedList) As Boolean
        If mForzaGruppo Then
            If iGruppi.Contains(mGruppoForzato) Then
                Return True
            Else
                Return False
            End If
        Else
            Return Appartiene(iGruppi)
        End If
    End Function


    ''' <summary>
    ''' The key is the name, not the ID, so renaming a user changes its key.
    ''' </summary>
    Public Overrides ReadOnly Property Key As String
        Get
            Return mNome
        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone shares references. Groups are copied so that changing the clone's groups
    ''' leaves the original untouched.
    ''' </summary>
    Public Shadows Function Clone() As cUtente
        Dim myClone As cUtente

        myClone = CType(MemberwiseClone(), cUtente)
        If Not myClone.Gruppi Is Nothing Then
            myClone.Gruppi = CloneGruppi()
        End If
        Return myClone
    End Function
    Public Overrides Function CloneMe() As Object
        CloneMe = Clone()
    End Function

End Class
