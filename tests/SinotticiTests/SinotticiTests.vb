Imports ConfigurazioneCanali
Imports Modulo_Sinottici
Imports Xunit

''' <summary>
''' xUnit creates an instance per test, so the field initializer starts a server for every test,
''' including tests that never call ConnConf. Dispose stops it.
''' </summary>
Public Class SinotticiTests
    Implements IDisposable

    Private ReadOnly mSrv As New StandIn

    Private Function ConnConf() As String
        ' Loads the configuration schema into this test's fresh server before handing out its
        ' connection string.
        mSrv.CaricaSchema()
        Return mSrv.ConnStr()
    End Function

    Private Shared Function Ingresso(ByVal ID As String, ByVal Gruppo As String, ByVal Valore As Single) As cMainIngresso
        ' ComResult 0 shows as "OK" in the summary test, and 3 shows as a communication error.
        Dim p As New cMainIngresso With {.ID = ID, .Descrizione = "Cella " & ID, .UM = "°C", .Decimali = 1, .AnalogValue = Valore, .ComResult = 0, .Valido = True}
        ' Gruppi is cleared so the input belongs only to the given group. The group is keyed by
        ' its text and valued as a Short, so CShort throws if Gruppo is not numeric.
        p.Gruppi.Clear()
        p.Gruppi.Add(Gruppo, CShort(Gruppo))
        Return p
    End Function

    Private Shared Function Operatore(ByVal Gruppo As String) As GestioneUtenti.cUtente
        Dim u As New GestioneUtenti.cUtente With {.Nome = "op"}
        ' The operator belongs to one group only, and the summary uses that group to filter
        ' inputs.
        u.Gruppi.Add(Gruppo, CShort(Gruppo))
        Return u
    End Function

    <Fact>
    Public Sub Sinottico_SalvatoERicaricatoConGliIngressiPosizionati()
        Dim conn As String = ConnConf()
        Dim l As New cListaSinottici With {.ConnectionString = conn}
        ' Two synoptics with the same elements are saved. Then "Vecchio" is removed and the list
        ' is saved again, so the reload shows whether SalvaDati deletes entries that left the
        ' list.
        For Each nome As String In {"Reparto", "Vecchio"}
            Dim s As New cSinottico With {.Descrizione = nome, .Immagine = "pianta.png"}
            s.Elementi.Add(New cElementoSinottico With {.Tipo = cElementoSinottico.TIPO_ELEMENTO.INGRESSO, .ID = "T1", .X = 40, .Y = 60})
            s.Elementi.Add(New cElementoSinottico With {.Tipo = cElementoSinottico.TIPO_ELEMENTO.COMANDO, .ID = "R1", .X = 200, .Y = 10, .Azione = cIngresso.TIPO_ATTIVITA.ACCENDI})
            l.Inserisci(s)
        Next
        Assert.True(l.SalvaDati(), l.ExMessage)
        l.Tipi.Remove("Vecchio")
        Assert.True(l.SalvaDati(), l.ExMessage)

        Dim r As New cListaSinottici With {.ConnectionString = conn}
        Assert.True(r.CaricaDati(), r.ExMessage)
        ' Only "Reparto" must remain. Keys is cast to String so it can be compared with an array.
        Assert.Equal(New String() {"Reparto"}, r.Tipi.Keys.Cast(Of String).ToArray)
        Dim sin As cSinottico = r.Tipi("Reparto")
        Assert.Equal("pianta.png", sin.Immagine)
        Assert.Equal(2, sin.Elementi.Count)
        Dim ing = sin.Elementi.Single(Function(x) x.Tipo = cElementoSinottico.TIPO_ELEMENTO.INGRESSO)
        ' Comparing tuples checks the ID and the position in one assertion.
        Assert.Equal(("T1", 40, 60), (ing.ID, ing.X, ing.Y))
        Assert.Equal(cIngresso.TIPO_ATTIVITA.ACCENDI, sin.Elementi.Single(Function(x) x.ID = "R1").Azione)

        ' The reloaded page shows the input's live value where it was placed.
        Dim ingressi As New cListaIngressi
        ingressi.Inserisci(Ingresso("T1", "5", 4.25))
        ' fSinottico loads the background named by Immagine from Path. A blank 300 by 200 PNG is
        ' written there under that name.
        IO.Directory.CreateDirectory(mSrv.Dati)
        Using bmp As New Bitmap(300, 200)
            bmp.Save(IO.Path.Combine(mSrv.Dati, "pianta.png"), Imaging.ImageFormat.Png)
        End Using
        Using f As New fSinottico With {.Sinottico = sin, .Ingressi = ingressi, .Path = mSrv.Dati}
            ' The form is shown before CaricaSinottico so its panels exist when the page is built.
            f.Show()
            f.CaricaSinottico()
            Dim lbl = f.Controls("pPagina").Controls("pbSfondo").Controls.OfType(Of Label).Single
            ' The label joins the ID, the value with Decimali digits and the UM. Commas are
            ' replaced so the check does not depend on the culture's decimal separator.
            Assert.Equal("T1: 4.3 °C", lbl.Text.Replace(",", "."))
            Assert.Equal(New Point(40, 60), lbl.Location)
        End Using
    End Sub

    <Fact>
    Public Sub Riepilogo_SoloGliIngressiDeiGruppiDellUtente()
        Dim ingressi As New cListaIngressi
        ingressi.Inserisci(Ingresso("A", "5", 12.34))
        ingressi.Inserisci(Ingresso("B", "7", 3))
        ' C is in group 5 like A but is disabled, and B is in group 7. With AbilitaGruppi on and
        ' an operator of group 5, only A appears.
        Dim spento As cMainIngresso = Ingresso("C", "5", 1)
        spento.Abilitato = False
        ingressi.Inserisci(spento)
        Using f As New RiepilogoIngressi.fRiepilogo With {.Ingressi = ingressi, .AbilitaGruppi = True, .Utente = Operatore("5")}
            f.Configura()
            Dim righe = CType(f.Controls("dgwRiepilogo"), DataGridView).Rows.Cast(Of DataGridViewRow).ToList
            Assert.Single(righe)
            ' Column 1 is skipped. Columns 0, 2, 3 and 4 hold the ID, the value rounded to
            ' Decimali (12.34 becomes 12.3), the UM and the state.
            Assert.Equal({"A", "12.3", "°C", "OK"}, {righe(0).Cells(0).Value, righe(0).Cells(2).Value.ToString.Replace(",", "."), righe(0).Cells(3).Value, righe(0).Cells(4).Value})
            ' The input is changed in place and Configura runs again. With groups off, the two
            ' enabled inputs appear, and A, in the first row, shows its ComResult of 3 as a
            ' communication error.
            ingressi.Tipi("A").AnalogValue = 20
            ingressi.Tipi("A").ComResult = 3
            f.AbilitaGruppi = False
            f.Configura()
            Assert.Equal(2, CType(f.Controls("dgwRiepilogo"), DataGridView).Rows.Count)
            Assert.Equal("Errore comunicazione", CType(f.Controls("dgwRiepilogo"), DataGridView).Rows(0).Cells(4).Value)
        End Using
    End Sub

    <Fact>
    Public Sub DialogoSinottico_ConGruppiSpentiOffreIngressiEUscite()
        Dim ingressi As New cConfCanali
        ingressi.Inserisci(Ingresso("T1", "5", 0))
        Dim uscite As New cConfUscite
        Dim u As New cUscita With {.ID = "R1"}
        u.Gruppi.Add("5", CShort(5))
        uscite.Inserisci(u)
        Using f As New fSinotticoDlg With {.ListaIngressi = ingressi, .ListaUscite = uscite, .Utente = New GestioneUtenti.cUtente}
            f.Show()
            Dim cbTipo As ComboBox = CType(f.Controls.Find("cbTipo", True)(0), ComboBox)
            Dim cbID As ComboBox = CType(f.Controls.Find("cbID", True)(0), ComboBox)
            ' cbID starts with the inputs. cbTipo's SelectedIndex is set from the COMANDO enum
            ' value, so the order of TIPO_ELEMENTO must match the order of cbTipo's items for the
            ' list to switch to outputs.
            Assert.Equal({"T1"}, cbID.Items.Cast(Of String))
            cbTipo.SelectedIndex = cElementoSinottico.TIPO_ELEMENTO.COMANDO
            Assert.Equal({"R1"}, cbID.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub ImpostazioniWeb_SalvateERiletteDaCSettings()
        Dim conn As String = ConnConf()
        Dim s As New WebConf.cSettings With {.ConnectionString = conn}
        ' On a freshly loaded schema the refresh, short timeout and long timeout read 30, 3 and
        ' 10.
        Assert.True(s.CaricaDati(), s.ExMessage)
        Assert.Equal((30, 3, 10), (s.MainRefresh, s.ShortCommandTimeout, s.LongCommandTimeout))

        Using f As New WebConf.fConfWeb
            f.ConnectionString = conn
            f.SaveDirectory = mSrv.Dati
            f.Show()
            Assert.True(f.CaricaDati())
            Dim gb As Control = f.Controls("gbSettings")
            ' Only the refresh and the long timeout change, so the short timeout must stay 3 after
            ' saving.
            CType(gb.Controls("nudRefresh"), NumericUpDown).Value = 45
            CType(gb.Controls("nudLong"), NumericUpDown).Value = 20
            ' Saving goes through the tool strip's save button, as a user would do it.
            CType(CType(f.Controls("tsConfCanali"), ToolStrip).Items("SalvaToolStripButton"), ToolStripButton).PerformClick()
            Assert.True(f.Modificato)
            f.ExitSalva = False
        End Using

        Dim r As New WebConf.cSettings With {.ConnectionString = conn}
        Assert.True(r.CaricaDati(), r.ExMessage)
        ' A new cSettings reads 45 and 20 back from the database, with the untouched 3 unchanged.
        Assert.Equal((45, 3, 20), (r.MainRefresh, r.ShortCommandTimeout, r.LongCommandTimeout))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the server and removes its data folder, including any image written there.
        mSrv.Dispose()
    End Sub
End Class
