Imports System.Windows.Forms
Imports ConfigurazioneCanali
Imports Xunit

Public Class DbTests
    Implements IClassFixture(Of DbFixture)

    ''' <summary>
    ''' xUnit passes the same DbFixture to every test in this class, so database rows written by one
    ''' test can still be there in another.
    ''' </summary>
    Private ReadOnly mDb As DbFixture

    Public Sub New(ByVal db As DbFixture)
        mDb = db
    End Sub

    ''' <summary>
    ''' Searches the whole control tree of the form by name and casts the first match. A missing
    ''' name throws, because (0) is taken from an empty array.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

    <Fact>
    Public Sub Ingresso_ConfiguratoSalvatoERicaricato()
        ' Salva writes its outcome to StatusLabel, so a fresh label is attached and its text
        ' "Elementi Salvati" is read as success.
        Dim cls As New fConfCanaliClass With {.StatusLabel = New ToolStripStatusLabel}
        cls.ConnectionString = mDb.ConnStr
        Assert.True(cls.CaricaDati())
        ' The input is filled through the same dialog path as in FinestreTests, with this class's
        ' collection used as the list of existing inputs.
        Dim p As cMainIngresso = FinestreTests.ConfiguraIngresso(cls.MyTableCollection)
        ' The default groups are replaced by group "3" alone, which is checked after the reload.
        p.Gruppi.Clear() : p.Gruppi.Add("3", CShort(3))
        cls.MyTableCollection.Inserisci(p)
        cls.Salva(EventArgs.Empty)
        Assert.Equal("Elementi Salvati", cls.StatusLabel.Text)

        ' A separate cListaIngressi reloads from the database, so the asserts test what was stored
        ' rather than the objects that were saved.
        Dim l As New cListaIngressi With {.ConnectionString = mDb.ConnStr}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Dim r As cMainIngresso = l.Tipi("T9")
        Assert.Equal("Cella 9", r.Descrizione)
        Assert.Equal("°C", r.UM)
        Assert.Equal("T1*2", r.Formula)
        Assert.Equal(cIngresso.TIPO_INGRESSO.FORMULA, r.TipoIngresso)
        Assert.Equal(cIngresso.TIPO_ALLARME.HI, r.Allarme(0))
        Assert.Equal(8.0F, r.SetPoint(0))
        Assert.Equal(120, r.Ritardo(0))
        Assert.Equal(cIngresso.TIPO_ATTIVITA.ECC_RELE, r.Attivita1(0))
        ' Slot 4 was never filled in the dialog. It comes back as Errore_Com, the default that
        ' RegoleTests also expects for a new cIngresso.
        Assert.Equal(cIngresso.TIPO_ALLARME.Errore_Com, r.Allarme(4))
        Assert.True(r.Gruppi.Contains("3"))
        Assert.Equal(0, r.ListaEtichette.Tipi.Count)
    End Sub

    <Fact>
    Public Sub Uscita_ConfigurataSalvataERicaricata()
        Dim cls As New fConfUsciteClass With {.StatusLabel = New ToolStripStatusLabel}
        cls.ConnectionString = mDb.ConnStr
        Assert.True(cls.CaricaDati())
        ' CustomObj and ListaUscite are set before Show; the controls are filled after it, and OK
        ' is clicked as a user would.
        Using dlg As New fUscitaDlg
            dlg.CustomObj = New cUscita
            dlg.ListaUscite = cls.MyTableCollection
            dlg.Show()
            Ctl(Of TextBox)(dlg, "tbID").Text = "R1"
            Ctl(Of TextBox)(dlg, "tbFullAddress").Text = "NODO1.DO1"
            Ctl(Of CheckBox)(dlg, "cbMailFall").Checked = True
            Ctl(Of NumericUpDown)(dlg, "nudTentativi").Value = 30
            Ctl(Of CheckBox)(dlg, "cbAbManut").Checked = True
            Ctl(Of Button)(dlg, "OK_Button").PerformClick()
            ' The object is inserted only after the dialog has accepted the values with
            ' DialogResult.OK.
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            cls.MyTableCollection.Inserisci(dlg.CustomObj)
        End Using
        cls.Salva(EventArgs.Empty)
        Assert.Equal("Elementi Salvati", cls.StatusLabel.Text)

        Dim l As New cConfUscite With {.ConnectionString = mDb.ConnStr}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Dim u As cUscita = l.Tipi("R1")
        Assert.Equal("NODO1.DO1", u.FullAddress)
        Assert.True(u.MailFall)
        ' The SMS flag was never checked in the dialog, so it is expected to stay False.
        Assert.False(u.SmsFall)
        Assert.Equal(30, u.TempoTentativi)
        ' AbilitaManutenzione is read through the IManutenzione interface that cUscita is assigned
        ' to.
        Dim m As IManutenzione = u
        Assert.True(m.AbilitaManutenzione)
        ' No group was set in the dialog, so group "1" is the default that the output is expected
        ' to carry.
        Assert.True(u.Gruppi.Contains("1"))
    End Sub

    <Fact>
    Public Sub PaginaTrend_ConfigurataSalvataERicaricata()
        Dim cls As New fConfTrendClass With {.StatusLabel = New ToolStripStatusLabel}
        cls.ConnectionString = mDb.ConnStr
        Assert.True(cls.CaricaDati())
        Using dlg As New fPaginaDlg
            dlg.CustomObj = New cPaginaTrend
            dlg.Show()
            Ctl(Of TextBox)(dlg, "tbDescrizione").Text = "Celle frigo"
            ' Grid row 1 holds the input ID, an index and a colour name. These come back as
            ' AllarmeIng(1), AllarmeIndex(1) and AllarmeColore(1), with the colour compared by
            ' ARGB.
            With Ctl(Of DataGridView)(dlg, "dgwAllarmiPag").Rows(1)
                .Cells(1).Value = "T9" : .Cells(2).Value = "2" : .Cells(3).Value = "Orange"
            End With
            Ctl(Of NumericUpDown)(dlg, "nudLimiteBasso").Value = -30
            Ctl(Of Button)(dlg, "OK_Button").PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            cls.MyTableCollection.Inserisci(dlg.CustomObj)
        End Using
        cls.Salva(EventArgs.Empty)
        Assert.Equal("Elementi Salvati", cls.StatusLabel.Text)

        Dim l As New cConfTrend With {.ConnectionString = mDb.ConnStr}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Dim pag As cPaginaTrend = l.Tipi("Celle frigo")
        Assert.Equal("T9", pag.AllarmeIng(1))
        Assert.Equal(2, pag.AllarmeIndex(1))
        Assert.Equal(Drawing.Color.Orange.ToArgb, pag.AllarmeColore(1))
        ' Colore(0) and LimiteAlto were not touched, so these asserts check their defaults: a blue
        ' pen and 100.
        Assert.Equal(Drawing.Color.Blue.ToArgb, pag.IntToPen(pag.Colore(0)).Color.ToArgb)
        Assert.Equal(-30.0F, pag.LimiteBasso)
        Assert.Equal(100.0F, pag.LimiteAlto)
    End Sub

    <Fact>
    Public Sub Licenza_LimitaIngressiEDispositivi()
        Dim c As New cConfCanali With {.ConnectionString = mDb.ConnStr}
        Assert.True(c.CaricaDati(), c.ExMessage)
        ' Each entry is "ID:model" split at the colon. L1, L3 and L4 use DM_VR18, and L2 uses
        ' DM_1400.
        For Each d As String In New String() {"L1:DM_VR18", "L2:DM_1400", "L3:DM_VR18", "L4:DM_VR18"}
            c.Inserisci(New cMainIngresso With {.ID = d.Split(":"c)(0), .Dispositivo = d.Split(":"c)(1)})
        Next
        Assert.True(c.SalvaDati(), c.ExMessage)
        Dim d1 As New cListaDispositivi With {.ConnectionString = mDb.ConnStr}
        d1.Inserisci(New cDispositivo With {.Nome = "VR", .Modello = "DM_VR18", .Porta = "/dev/ttyS0", .Indirizzo = "+393330001111"})
        d1.Inserisci(New cDispositivo With {.Nome = "LR", .Modello = "DM_1400", .Porta = "127.0.0.1:502"})
        Assert.True(d1.SalvaDati(), d1.ExMessage)

        ' With at most two inputs and only DM_VR18 devices allowed, L1 and L3 are enabled. L2 is
        ' disabled because its model differs, and L4 is disabled because L1 and L3 already fill
        ' the limit of two.
        Dim l As New cListaIngressi With {.ConnectionString = mDb.ConnStr, .MaxIngressi = 2, .BloccoDispositivi = True, .UnicoDispositivo = "DM_VR18"}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Assert.True(CType(l.Tipi("L1"), cIngresso).Abilitato)
        Assert.False(CType(l.Tipi("L2"), cIngresso).Abilitato)
        Assert.True(CType(l.Tipi("L3"), cIngresso).Abilitato)
        Assert.False(CType(l.Tipi("L4"), cIngresso).Abilitato)
        ' The same device block keeps only VR, whose model is DM_VR18; LR, with model DM_1400, is
        ' left out.
        Dim d2 As New cListaDispositivi With {.ConnectionString = mDb.ConnStr, .BloccoDispositivi = True, .UnicoDispositivo = "DM_VR18"}
        Assert.True(d2.CaricaDati(), d2.ExMessage)
        Assert.Equal(New Object() {"VR"}, d2.Tipi.Keys.Cast(Of Object).ToArray())
        ' A phone number is a device address too (D9111).
        Assert.Equal("+393330001111", CType(d2.Tipi("VR"), cDispositivo).Indirizzo)
    End Sub

    <Fact>
    Public Sub ValoriAttuali_LettiNellaListaIngressi()
        Dim c As New cConfCanali With {.ConnectionString = mDb.ConnStr}
        Assert.True(c.CaricaDati(), c.ExMessage)
        ' The guards stop an ID that is already in the shared fixture database from being inserted
        ' twice.
        If Not c.Tipi.Contains("V1") Then c.Inserisci(New cMainIngresso With {.ID = "V1", .DataLogger = True})
        If Not c.Tipi.Contains("V2") Then c.Inserisci(New cMainIngresso With {.ID = "V2", .TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE})
        Assert.True(c.SalvaDati(), c.ExMessage)
        ' The asserts read the second argument of the procedure back as the value and the third as
        ' ComResult, for example 3 for V2.
        mDb.Esegui("EXEC UPDATE_VALORIATTUALI 'V1', 12.5, 0, '2026-15-12 10:30:00'")
        mDb.Esegui("EXEC UPDATE_VALORIATTUALI 'V2', 1, 3, '2026-15-12 10:30:00'")
        Dim l As New cListaIngressi With {.ConnectionString = mDb.ConnStr}
        ' And evaluates both sides, unlike AndAlso, so CaricaActValues runs even when CaricaDati
        ' fails.
        Assert.True(l.CaricaDati() And l.CaricaActValues(), l.ExMessage)
        Dim v1 As cMainIngresso = l.Tipi("V1"), v2 As cMainIngresso = l.Tipi("V2")
        Assert.Equal(12.5F, v1.AnalogValue)
        Assert.True(v1.Valido)
        Assert.Equal(New Date(2026, 12, 15, 10, 30, 0), v1.UltimoScarico)
        Assert.Equal(CByte(1), v2.DigitalValue)
        ' The web pages show AnalogValue for every input.
        Assert.Equal(1.0F, v2.AnalogValue)
        Assert.Equal(3, v2.ComResult)
    End Sub

    <Fact>
    Public Sub Criticita_LivelloZeroSempre()
        ' Only the row with ID 7 is inserted. Level 0 ("Nessuna") is expected to come from
        ' cListaCriticita with no row behind it, and an unknown ID gives Nothing.
        mDb.Esegui("INSERT INTO Criticita (CR_ID, CR_Nome, CR_RichiediNotaAcc, CR_Invio, CR_Accetta, CR_TipoRipeti, CR_MinRipeti) VALUES (7, 'Alta', 1, 3, 1, 2, 15)")
        Dim l As New cListaCriticita With {.ConnectionString = mDb.ConnStr}
        Assert.True(l.CaricaDati(), l.ExMessage)
        Assert.Equal("Nessuna", l.GetByID(0).Nome)
        Dim c As Criticita = l.GetByID(7)
        Assert.True(c.RichiediNotaAcc)
        Assert.Equal(Criticita.ACCETTADA.SUPERVISOR, c.Accetta)
        Assert.Equal(Criticita.RIPETIINVIO.ALLARMESENZATACITA, c.TipoRipeti)
        Assert.Null(l.GetByID(99))
    End Sub

End Class
