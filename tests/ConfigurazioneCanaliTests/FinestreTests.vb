Imports System.Windows.Forms
Imports ConfigurazioneCanali
Imports Xunit

Public Class FinestreTests

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal nome As String) As T
        Return CType(f.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>
    ''' Fills the input dialog as a user would and confirms it.
    ''' </summary>
    Friend Shared Function ConfiguraIngresso(ByVal lista As cConfCanali) As cMainIngresso
        ' The dialog is disposed at End Using even though the return happens inside the block. The
        ' caller gets the CustomObj the dialog filled.
        Using dlg As New fIngressoDlg
            dlg.CustomObj = New cMainIngresso
            dlg.ListaIngressi = lista
            dlg.Show()
            Ctl(Of TextBox)(dlg, "tbID").Text = "T9"
            Ctl(Of TextBox)(dlg, "tbDescrizione").Text = "Cella 9"
            Ctl(Of TextBox)(dlg, "tbUM").Text = "°C"
            Ctl(Of TextBox)(dlg, "tbFormula").Text = "T1*2"
            ' SelectedIndex is set to the enum value, so this relies on the combo items being in
            ' the same order as TIPO_INGRESSO.
            Ctl(Of ComboBox)(dlg, "cbTipo").SelectedIndex = cIngresso.TIPO_INGRESSO.FORMULA
            With Ctl(Of DataGridView)(dlg, "dgwAllarmi").Rows(0)
                ' In the alarm row, cell 1 holds the alarm type text, cell 2 the set point, cell 3
                ' the delay, and cell 5 the activity text from StringaTipoAttività. They are read
                ' back as HI, 8, 120 and ECC_RELE.
                .Cells(1).Value = "H" : .Cells(2).Value = "8" : .Cells(3).Value = "120"
                .Cells(5).Value = StringaTipoAttività(cIngresso.TIPO_ATTIVITA.ECC_RELE)
            End With
            Ctl(Of Button)(dlg, "OK_Button").PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Return dlg.CustomObj
        End Using
    End Function

    <Fact>
    Public Sub DialogoIngresso_LeggeICampi()
        ' An empty cConfCanali gives the dialog no existing IDs to compare "T9" against.
        Dim p As cMainIngresso = ConfiguraIngresso(New cConfCanali)
        Assert.Equal("T9", p.ID)
        Assert.Equal(cIngresso.TIPO_INGRESSO.FORMULA, p.TipoIngresso)
        Assert.Equal(cIngresso.TIPO_ALLARME.HI, p.Allarme(0))
        Assert.Equal(8.0F, p.SetPoint(0))
        Assert.Equal(120, p.Ritardo(0))
        Assert.Equal(cIngresso.TIPO_ATTIVITA.ECC_RELE, p.Attivita1(0))
        Assert.Equal(cIngresso.TIPO_ALLARME.Errore_Com, p.Allarme(4))
    End Sub
    <Fact>
    Public Sub AllarmiDlg_MostraSoloGliSlotInUso()
        ' Only slots 0 and 2 are set. Assigning Ingresso fills the grid without Show, and two rows
        ' are expected, the first showing the HI text.
        Dim i As New cIngresso With {.ID = "D1", .TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE}
        i.Allarme(0) = cIngresso.TIPO_ALLARME.HI
        i.Allarme(2) = cIngresso.TIPO_ALLARME.LO
        Using dlg As New fAllarmiDlg
            dlg.Ingresso = i
            Dim g As DataGridView = Ctl(Of DataGridView)(dlg, "dgwAllarmi")
            Assert.Equal(2, g.Rows.Count)
            Assert.Equal(StringaTipoAllarme(cIngresso.TIPO_ALLARME.HI), g.Rows(0).Cells(1).Value)
            Assert.Equal(5, g.Rows(1).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub DialogoPagina_ConGruppiSpentiOffreGliIngressi()
        Dim l As New cConfCanali
        Dim i As New cMainIngresso With {.ID = "T1"}
        ' T1 belongs only to group 5, while the user is a fresh cUtente with no groups added. The
        ' test still expects T1 among the colIngresso items.
        i.Gruppi.Clear() : i.Gruppi.Add("5", CShort(5))
        l.Inserisci(i)
        Using dlg As New fPaginaDlg With {.ListaIngressi = l, .Utente = New GestioneUtenti.cUtente}
            dlg.Show()
            Dim col As DataGridViewComboBoxColumn = CType(Ctl(Of DataGridView)(dlg, "dgwCanali").Columns("colIngresso"), DataGridViewComboBoxColumn)
            Assert.True(col.Items.Contains("T1"))
        End Using
    End Sub

    <Fact>
    Public Sub Immagine_FileMancanteMostraIlMotivo()
        ' A real 4×4 PNG is written to a temp file so the first load succeeds. Loading a name that
        ' does not exist must then return False, set the error label and clear the picture.
        Dim png As String = IO.Path.GetTempFileName()
        Using b As New Drawing.Bitmap(4, 4)
            b.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Using f As New fImmagine
            f.NomeFile = png
            Assert.True(f.CaricaImmagine())
            f.NomeFile = png & ".manca"
            Assert.False(f.CaricaImmagine())
            Assert.StartsWith("Impossibile", Ctl(Of Label)(f, "lErrore").Text)
            Assert.Null(Ctl(Of PictureBox)(f, "pbImmagine").Image)
        End Using
        IO.File.Delete(png)
    End Sub
End Class
