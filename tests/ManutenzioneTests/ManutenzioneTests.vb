Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports ManutenzioneSonde
Imports Xunit

Public Class ManutenzioneTests
    Implements IClassFixture(Of Db)

    ''' <summary>
    ''' One Db fixture is shared by every test in the class, so tests see each other's rows and must
    ''' not assume an empty database.
    ''' </summary>
    Private ReadOnly mDb As Db
    Private ReadOnly mUtente As New cUtente With {.ID = 1, .Nome = "Mario"}

    Public Sub New(ByVal db As Db)
        mDb = db
    End Sub

    ''' <summary>
    ''' Reloads the inputs from the database on each call; a load failure reports ExMessage.
    ''' </summary>
    Private Function Ingressi() As cListaIngressi
        Dim l As New cListaIngressi With {.ConnectionString = mDb.ConnStr}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Return l
    End Function

    <Fact>
    Public Sub Intervento_FissaLeProssimeScadenze()
        ' The test without a known input shows that RegistraIntervento looks up the intervention's
        ' ID in ListaIngressi.
        Dim lm As New cListaManut With {.ConnectionString = mDb.ConnStr, .ListaIngressi = Ingressi()}
        Dim fine As New Date(2026, 3, 5, 14, 30, 0)
        Dim m As New cManut With {.TempoInizio = fine.AddHours(-2), .TempoFine = fine, .ID = "T1", .Note = "",
            .TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT, .TipoIntervento = cManut.TIPO_INTERVENTO.TI_MANUT_PROG}
        Dim agg As Boolean
        ' agg is set by the call; for a scheduled maintenance on the configured input it comes
        ' back True.
        Assert.True(lm.RegistraIntervento(m, agg, mUtente), lm.ExMessage)
        Assert.True(agg)
        ' The same intervention is registered again, now as a calibration valid for 90 days.
        m.TipoIntervento = cManut.TIPO_INTERVENTO.TI_CALIBR_STR
        m.ValiditaCalibrazione = 90
        Assert.True(lm.RegistraIntervento(m, agg, mUtente), lm.ExMessage)

        Dim s As New cListaScadenze With {.ConnectionString = mDb.ConnStr}
        Assert.True(s.CaricaDati(), s.ExMessage)
        s.CalcolaProssimeScadenze()
        ' Both deadlines count from TempoFine, not TempoInizio: maintenance adds the input's MTBM
        ' of 30 days, and calibration adds the 90 days of validity.
        Assert.Equal(fine.AddDays(30), s.ProssimaManutenzione.Tempo)
        Assert.Equal(fine.AddDays(90), s.ProssimaCalibrazione.Tempo)
    End Sub

    <Fact>
    Public Sub Intervento_SondaSconosciuta_NessunaScadenza()
        Dim lm As New cListaManut With {.ConnectionString = mDb.ConnStr, .ListaIngressi = Ingressi()}
        Dim m As New cManut With {.TempoInizio = Now, .TempoFine = Now, .ID = "X9", .Note = "",
            .TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT, .TipoIntervento = cManut.TIPO_INTERVENTO.TI_MANUT_STR}
        ' agg starts True, so the assertion below proves the failing call cleared it.
        Dim agg As Boolean = True
        Assert.False(lm.RegistraIntervento(m, agg, mUtente))
        Assert.False(agg)
        Assert.Equal("ID Ingresso/Uscita non trovato", lm.ExMessage)
    End Sub

    <Fact>
    Public Sub CambioStato_AggiornaIlFlagDellIngresso()
        Dim ls As New cListaStato With {.ConnectionString = mDb.ConnStr}
        Dim st As New cStato With {.TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT, .ID = "T1", .Campo = cStato.TIPO_CAMPO.TC_CALIBRAZIONE, .Valore = True}
        Assert.True(ls.InsertStato(st, mUtente), ls.ExMessage)
        ' Reloading from the database shows that InsertStato stored the flag and set only the
        ' calibration one.
        Dim t1 As cMainIngresso = Ingressi().Tipi("T1")
        Assert.True(t1.InCalibrazione)
        Assert.False(t1.InManutenzione)
    End Sub

    <Fact>
    Public Sub CambiaStato_ModificaNegataEPoiTolta_NonVieneRestituita()
        ' A supervisor-level user opens the state window.
        Using f As New fCambiaStato With {.ConnectionString = mDb.ConnStr, .Utente = New cUtente With {.ID = 1, .Livello = cUtente.LIVELLO_UTENTE.LU_SUPERVISORE}}
            f.Show()
            Dim manut As CheckBox = Ctl(Of CheckBox)(f, "cbManut")
            ' Toggling the maintenance box gives the OK button a change to confirm.
            manut.Checked = Not manut.Checked
            ' "Modificare lo stato?" answered No: the dialog stays open.
            Dim no As New Timer With {.Interval = 100}
            ' Ticks run while the confirmation's modal loop is pumping messages, so they can
            ' answer a box opened from inside PerformClick.
            AddHandler no.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList().ForEach(Sub(x) x.DialogResult = DialogResult.No)
            no.Start()
            Ctl(Of Button)(f, "OK_Button").PerformClick()
            ' With the timer stopped, the second click must complete without a prompt: the box is
            ' restored, so there is nothing left to confirm.
            no.Stop()
            manut.Checked = Not manut.Checked
            Ctl(Of Button)(f, "OK_Button").PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
            ' The change that was refused and then undone is not returned to the caller.
            Assert.Null(f.StatoManut)
        End Using
    End Sub

    <Fact>
    Public Sub StatoSonde_EsportaRtfScriveIlFile()
        Dim ls As New cListaStato With {.ConnectionString = mDb.ConnStr}
        Dim st As New cStato With {.TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT, .ID = "T1", .Campo = cStato.TIPO_CAMPO.TC_CALIBRAZIONE, .Valore = True}
        Assert.True(ls.InsertStato(st, New cUtente With {.ID = 0}), ls.ExMessage)     ' the shipped schema's user 0
        Threading.Thread.Sleep(1100)    ' the window's search range ends at the current whole second
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".rtf")
        Dim msg As New List(Of String)
        Using f As New fStato(mDb.ConnStr) With {.Utente = mUtente}
            ' The export must write the temporary file and add nothing to msg, as the assertions
            ' below require.
            ConDialoghi(Sub()
                            f.Show()
                            ' The RTF format is selected before Esporta is pressed.
                            CType(Pulsante(f, "cbEsporta"), System.Windows.Forms.ToolStripComboBox).SelectedItem = "RTF"
                            Pulsante(f, "bEsporta").PerformClick()
                        End Sub, file, msg)
        End Using
        Assert.Empty(msg)
        Dim testo As String = IO.File.ReadAllText(file)
        ' An RTF document opens with {\rtf, and the state row just inserted for T1 must appear in
        ' it.
        Assert.StartsWith("{\rtf", testo)
        Assert.Contains("T1", testo)
    End Sub

    <Fact>
    Public Sub Scadenze_SalvateERicaricate()
        Dim s As New cListaScadenze With {.ConnectionString = mDb.ConnStr}
        Assert.True(s.CaricaDati(), s.ExMessage)
        ' The count is read first because other tests in the shared database may already have
        ' stored deadlines.
        Dim n As Integer = s.Tipi.Count
        Dim tempo As New Date(2099, 1, 2, 3, 4, 5)
        ' Num n + 100 is meant to be a new key; after the reload exactly one more deadline is
        ' expected.
        s.Inserisci(New cScadenza With {.Num = n + 100, .ID = "T9", .TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT,
            .TipoScadenza = cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD, .Tempo = tempo})
        Assert.True(s.SalvaDati(), s.ExMessage)
        Dim r As New cListaScadenze With {.ConnectionString = mDb.ConnStr}
        Assert.True(r.CaricaDati(), r.ExMessage)
        Assert.Equal(n + 1, r.Tipi.Count)
        ' The time has whole seconds, so it must come back exactly equal after the round trip.
        Assert.Contains(r.Tipi.Values.Cast(Of cScadenza), Function(x) x.ID = "T9" AndAlso x.Tempo = tempo)
    End Sub

    ''' <summary>
    ''' Builds a maintenance deadline for T1 that falls due ore hours from now and was last notified
    ''' at ultima (Nothing means never notified).
    ''' </summary>
    Private Shared Function Scad(ByVal num As Integer, ByVal ore As Double, ByVal ultima As Date) As cScadenza
        Return New cScadenza With {.Num = num, .ID = "T1", .TipoSonda = ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT,
            .TipoScadenza = cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD, .Tempo = Now.AddHours(ore), .UltimaNotifica = ultima}
    End Function

    <Fact>
    Public Sub Notifica_SoloDentroLaFinestraEDopoLIntervallo()
        ' No connection string is set: the notification check works only on these in-memory lists.
        Dim ing As New cListaIngressi
        ing.Inserisci(Db.Sonda())
        Dim s As New cListaScadenze With {.ListaIngressi = ing}
        s.Inserisci(Scad(1, 24, Nothing))               ' in the 48 h window, never notified
        s.Inserisci(Scad(2, 100, Nothing))              ' window not open yet
        s.Inserisci(Scad(3, 24, Now.AddHours(-2)))      ' notified 2 h ago, repeat every 24 h
        s.Inserisci(Scad(4, -5, Now.AddHours(-30)))     ' overdue, last notice 30 h ago
        Assert.True(s.GestioneManutenzione())
        ' T1 has its first notice 48 h ahead and a repeat every 24 h. Deadline 1 is inside the
        ' window and never notified; 2 is 100 h away, past 48; 3 was notified only 2 h ago; 4 is
        ' overdue with 30 h ≥ 24. So only 1 and 4 are notified.
        Assert.Equal({1, 4}, s.Notifica.Select(Function(x) x.Num).OrderBy(Function(n) n).ToArray())
    End Sub
End Class
