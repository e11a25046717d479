Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports ModuloAllarmi
Imports Xunit

''' <summary>
''' xUnit builds a new instance of this class for each test, so every test starts from a freshly
''' installed Db, which Dispose releases afterwards.
''' </summary>
Public Class AllarmiTests
    Implements IDisposable

    Private ReadOnly mDb As New Db
    ''' <summary>
    ''' Both enum values are held as Integer because mDb.Ingresso takes plain Integer arguments for
    ''' the input type and the alarm type.
    ''' </summary>
    Private Const ANALOGICO As Integer = cIngresso.TIPO_INGRESSO.ANALOGICO
    Private Const HI As Integer = cIngresso.TIPO_ALLARME.HI

    ''' <summary>
    ''' The tests call this only after writing their rows with mDb.Ingresso and mDb.Criticita. A
    ''' failed load shows ExMessage as the assertion message.
    ''' </summary>
    Private Function Gestione() As cGestioneAllarmi
        Dim g As New cGestioneAllarmi
        g.ConnectionString = mDb.Conf
        Assert.True(g.CaricaDati(), g.ExMessage)
        Return g
    End Function

    ''' <summary>
    ''' Sends reading v for input T1 with code 0 and an empty description, then runs one control
    ''' pass. ErroreDiComunicazione calls AggiornaValoreIngresso directly instead, so it can pass a
    ''' nonzero code.
    ''' </summary>
    Private Sub Valore(ByVal g As cGestioneAllarmi, ByVal v As Single)
        Assert.True(g.AggiornaValoreIngresso("T1", v, 0, "", Now))
        Assert.True(g.ControlIngAll(), g.ExMessage)
    End Sub

    Private Function Attivi() As DataTable
        Return mDb.Esegui(mDb.Conf, "SELECT * FROM AllarmiAttivi")
    End Function

    ''' <summary>
    ''' Writes the user row with name "U" &amp; ID, so ID 5 shows up in the history as "U5". It
    ''' returns an in-memory user with the same ID and level.
    ''' </summary>
    Private Function Utente(ByVal ID As Short, ByVal Livello As cUtente.LIVELLO_UTENTE) As cUtente
        mDb.Esegui(mDb.Conf, "INSERT INTO Utenti (US_ID, US_Nome, US_Livello) VALUES (@p0, @p1, @p2)", ID, "U" & ID, CInt(Livello))
        Return New cUtente With {.ID = ID, .Livello = Livello}
    End Function

    <Fact>
    Public Sub ValoreOltreHI_AllarmeSoloDopoIlRitardo_ScriveAttiviEAccodaAzioni()
        ' Sets a setpoint of 50 and a delay of 1. The test expects no alarm right after a reading
        ' of 60, and an alarm only after sleeping 1100 ms.
        mDb.Ingresso("T1", ANALOGICO, HI, 50, 1, 0, cIngresso.TIPO_ATTIVITA.ALLARME)
        Dim g As cGestioneAllarmi = Gestione()
        Valore(g, 60)
        Assert.False(g.IsAllarm("T1"))
        Assert.Equal(0, Attivi.Rows.Count)
        ' While the delay runs, the pending alarm sits in TempAllarmi and not yet in
        ' AllarmiAttivi.
        Assert.Equal(1, mDb.Esegui(mDb.Conf, "SELECT * FROM TempAllarmi").Rows.Count)
        Threading.Thread.Sleep(1100)
        Assert.True(g.ControlIngAll(), g.ExMessage)
        Assert.True(g.IsAllarm("T1"))
        Assert.True(g.NuovoAllarme)
        ' Once the alarm becomes active, its pending row is gone.
        Assert.Equal(0, mDb.Esegui(mDb.Conf, "SELECT * FROM TempAllarmi").Rows.Count)
        Dim r As DataRow = Attivi.Rows(0)
        Assert.Equal("T1", r("AA_IDIngresso"))
        Assert.Equal(StringaTipoAllarme(cIngresso.TIPO_ALLARME.HI), r("AA_TipoAll"))
        Dim az As cEventoAzione = g.CodaAzioni.Dequeue
        Assert.Equal(cIngresso.TIPO_ATTIVITA.ALLARME, az.Azione)
        Assert.Equal("Inizio", az.Tipo)
        Assert.Equal(60.0F, az.Valore)
        ' An action that failed is stored and comes back when due.
        Assert.True(g.InsertAzione(az, Now.AddSeconds(-1)), g.ExMessage)
        ' With a due time one second in the past, the test expects 0 and the stored action exposed
        ' in AzioneDb. After AggiornaAzione moves it ten minutes ahead, it expects 1.
        Assert.Equal(0, g.ControllaAzioni())
        Assert.Equal("T1", g.AzioneDb.IDIng)
        Assert.True(g.AggiornaAzione(g.IDAzione, Now.AddMinutes(10)))
        Assert.Equal(1, g.ControllaAzioni())
    End Sub

    <Fact>
    Public Sub Accettazione_PoiRientro_PassaAlloStorico()
        ' A delay of 0 lets a single Valore call raise the alarm at once.
        mDb.Ingresso("T1", ANALOGICO, HI, 50, 0, 0, cIngresso.TIPO_ATTIVITA.ALLARME)
        Dim g As cGestioneAllarmi = Gestione()
        Valore(g, 60)
        Dim id As Integer = CInt(Attivi.Rows(0)("AA_IDAllarme"))
        Assert.True(g.AccettaAllarme("T1", Now, "H", id, Utente(5, cUtente.LIVELLO_UTENTE.LU_SUPERVISORE), "visto"))
        Assert.False(IsDBNull(Attivi.Rows(0)("AA_DataOraAcc")))
        ' A reading of 40 is back under the setpoint of 50. Because the alarm was already
        ' accepted, its row leaves AllarmiAttivi and the history shows user U5 and the note.
        Valore(g, 40)
        Assert.False(g.IsAllarm("T1"))
        Assert.Equal(0, Attivi.Rows.Count)
        ' A window from one hour before to one hour after now, with "TUTTI" on both filters, finds
        ' the alarm just closed.
        Dim s As New cListaStorico With {.ConnectionString = mDb.Conf, .Inizio = Now.AddHours(-1), .Fine = Now.AddHours(1), .Ingresso = "TUTTI", .Allarme = "TUTTI"}
        Assert.True(s.CaricaDati(), s.ExMessage)
        Dim a As cAllarme = s.Tipi.GetByIndex(0)
        Assert.Equal("U5", a.Utente)
        Assert.Equal("visto", a.Note)
        Assert.NotEqual(Date.MinValue, a.TempoFine)
    End Sub

    <Fact>
    Public Sub Rientro_SenzaAccettazione_RestaFinoAllaNotaDelSupervisore()
        ' Criticity 1 requires a note and restricts acceptance to the supervisor level. Passing 1
        ' as the criticity argument of Ingresso links T1 to it.
        mDb.Criticita(1, True, 0, Criticita.ACCETTADA.SUPERVISOR, 0, 0)
        mDb.Ingresso("T1", ANALOGICO, HI, 50, 0, 1, cIngresso.TIPO_ATTIVITA.ALLARME)
        Dim g As cGestioneAllarmi = Gestione()
        Valore(g, 60)
        ' The reading returns under the setpoint without acceptance, so the row stays active and
        ' only gets AA_DataOraFine.
        Valore(g, 40)
        Assert.False(g.IsAllarm("T1"))
        Dim r As DataRow = Attivi.Rows(0)
        Assert.False(IsDBNull(r("AA_DataOraFine")))
        Dim op As cUtente = Utente(3, cUtente.LIVELLO_UTENTE.LU_OPERATORE)
        Dim sup As cUtente = Utente(4, cUtente.LIVELLO_UTENTE.LU_SUPERVISORE)
        ' The operator is refused (TN_NOACC) and the supervisor is asked for a note (TN_NOTA). The
        ' operator's acceptance then fails, while the supervisor's, with its note, moves the row
        ' to StoricoAllarmi.
        Assert.Equal(TIPO_NOTA.TN_NOACC, g.ControllaNotaAcc("T1", "H", op))
        Assert.Equal(TIPO_NOTA.TN_NOTA, g.ControllaNotaAcc("T1", "H", sup))
        Assert.False(g.AccettaAllarme("T1", Now, "H", CInt(r("AA_IDAllarme")), op, ""))
        Assert.True(g.AccettaAllarme("T1", Now, "H", CInt(r("AA_IDAllarme")), sup, "controllato"))
        Assert.Equal(0, Attivi.Rows.Count)
        Assert.Equal("controllato", mDb.Esegui(mDb.Conf, "SELECT SA_Note FROM StoricoAllarmi").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub Ripetizione_FinoAllAccettazione()
        ' Repeat type ALLARMESENZATACITA with an interval of 1, and no note required.
        mDb.Criticita(1, False, 0, 0, Criticita.RIPETIINVIO.ALLARMESENZATACITA, 1)
        mDb.Ingresso("T1", ANALOGICO, HI, 50, 0, 1, cIngresso.TIPO_ATTIVITA.ALLARME)
        Dim g As cGestioneAllarmi = Gestione()
        Valore(g, 60)
        ' Dropping the start action leaves only repeat actions to count.
        g.CodaAzioni.Clear()
        Dim ing As cIngAll = g.Tipi("T1")
        Assert.True(g.ControlIngAll())
        Assert.Equal(0, g.CodaAzioni.Count)
        ' Moving the last send two minutes back puts it past the interval of 1. The test then
        ' expects a "Rip" action that carries the current value 60.
        ing.UltimoInvio(0) = Now.AddMinutes(-2)
        Assert.True(g.ControlIngAll())
        Dim az As cEventoAzione = g.CodaAzioni.Dequeue
        Assert.Equal("Rip", az.Tipo)
        Assert.Equal(60.0F, az.Valore)
        ' After acceptance, the same backdating must produce no repeat.
        Assert.True(g.AccettaAllarme("T1", Now, "H", ing.IDAll(0), New cUtente With {.ID = 0}, ""))
        g.CodaAzioni.Clear()
        ing.UltimoInvio(0) = Now.AddMinutes(-2)
        Assert.True(g.ControlIngAll())
        Assert.Equal(0, g.CodaAzioni.Count)
    End Sub

    <Fact>
    Public Sub ErroreDiComunicazione_AllarmeCOMConCodice()
        mDb.Ingresso("T1", ANALOGICO, HI, 50, 0, 0, cIngresso.TIPO_ATTIVITA.ALLARME)
        Dim g As cGestioneAllarmi = Gestione()
        ' Code -5 with description "timeout" is expected to raise an Errore_Com alarm that stores
        ' both the code and the description.
        Assert.True(g.AggiornaValoreIngresso("T1", 0, -5, "timeout", Now))
        Assert.True(g.ControlIngAll(), g.ExMessage)
        Dim r As DataRow = Attivi.Rows(0)
        Assert.Equal(StringaTipoAllarme(cIngresso.TIPO_ALLARME.Errore_Com), r("AA_TipoAll"))
        Assert.Equal(-5, CInt(r("AA_Codice")))
        Assert.Equal("timeout", r("AA_Descr"))
        ' A good reading ends the communication alarm. The row stays in AllarmiAttivi with
        ' AA_DataOraFine set, because it was never accepted.
        Valore(g, 40)
        Assert.False(g.IsAllarm("T1"))
        Assert.False(IsDBNull(Attivi.Rows(0)("AA_DataOraFine")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mDb.Dispose()
    End Sub
End Class
