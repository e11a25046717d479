Imports ClassiBase
Imports ConfigurazioneCanali

''' <summary>
''' Edits one synoptic page: its name, its background image (copied into SaveDirectory\Immagini)
''' and its elements, placed by choosing one and clicking on the image. Inputs and outputs are
''' offered only if the user belongs to their groups (all of them with groups off or no user).
''' </summary>
Public Class fSinotticoDlg
    Implements IMyDlgForm(Of cSinottico)

    ''' <summary>
    ''' Element additions and removals and a new image change this object as soon as they happen.
    ''' Only Descrizione waits for OK.
    ''' </summary>
    Private mSinottico As New cSinottico
    ''' <summary>
    ''' Chooses the title in Load; MyShowDialog sets it before the form is shown.
    ''' </summary>
    Private mNuovo As Boolean = True
    Private mListaIngressi As New cConfCanali
    Private mListaUscite As New cConfUscite
    Private mSinottici As New cListaSinottici
    Private mUtente As GestioneUtenti.cUtente
    Private mAbilitaGruppi As Boolean
    Private mSaveDirectory As String = ""
    ''' <summary>
    ''' The order must match cbAzione's entries: pbImmagine_MouseClick maps the combo's index
    ''' straight into this array.
    ''' </summary>
    Private Shared mAzioni() As cIngresso.TIPO_ATTIVITA = {cIngresso.TIPO_ATTIVITA.ACCENDI, cIngresso.TIPO_ATTIVITA.SPEGNI, cIngresso.TIPO_ATTIVITA.PULSE}

    Private mDescrNulla As String = "La descrizione non può essere vuota"
    Private mNuovoSin As String = "Nuovo Sinottico"
    Private mModificaSin As String = "Modifica Sinottico"
    ''' <summary>
    ''' cbTipo's index is cast to TIPO_ELEMENTO, and RiempiGriglia indexes this array by el.Tipo, so
    ''' the order must follow the enum's values. UpdateLanguage translates the names in place as
    ''' Tipo0 to Tipo2.
    ''' </summary>
    Private mTipi() As String = {"Ingresso", "Sinottico", "Comando"}

    Public Property CustomObj() As cSinottico Implements IMyDlgForm(Of cSinottico).CustomObj
        Get
            Return mSinottico
        End Get
        Set(ByVal value As cSinottico)
            mSinottico = value
        End Set
    End Property
    Public WriteOnly Property ListaIngressi() As cConfCanali
        Set(ByVal value As cConfCanali)
            mListaIngressi = value
        End Set
    End Property
    Public WriteOnly Property ListaUscite() As cConfUscite
        Set(ByVal value As cConfUscite)
            mListaUscite = value
        End Set
    End Property
    ''' <summary>
    ''' The pages a link element can point to.
    ''' </summary>
    Public WriteOnly Property Sinottici() As cListaSinottici
        Set(ByVal value As cListaSinottici)
            mSinottici = value
        End Set
    End Property
    Public WriteOnly Property Utente() As GestioneUtenti.cUtente
        Set(ByVal value As GestioneUtenti.cUtente)
            mUtente = value
        End Set
    End Property
    Public WriteOnly Property AbilitaGruppi() As Boolean
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property
    Public WriteOnly Property SaveDirectory() As String
        Set(ByVal value As String)
            mSaveDirectory = value
        End Set
    End Property

    Public Function MyShowDialog(ByVal iNuovo As Boolean) As DialogResult Implements IMyDlgForm(Of cSinottico).MyShowDialog
        mNuovo = iNuovo
        Return ShowDialog()
    End Function

    ''' <summary>
    ''' Immagine stores only a file name, always resolved here. With SaveDirectory "", this is a
    ''' folder "Immagini" relative to the current directory.
    ''' </summary>
    Private Function Cartella() As String
        Return IO.Path.Combine(mSaveDirectory, "Immagini")
    End Function

    Private Sub fSinotticoDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(mNuovo, mNuovoSin, mModificaSin)
        tbDescrizione.Text = mSinottico.Descrizione
        tbImmagine.Text = mSinottico.Immagine
        cbTipo.Items.Clear()
        ' The type names are refilled on every load, so translations made since the last load are
        ' used.
        cbTipo.Items.AddRange(mTipi)
        cbAzione.Items.Clear()
        For Each a As cIngresso.TIPO_ATTIVITA In mAzioni
            cbAzione.Items.Add(StringaTipoAttività(a))
        Next
        cbAzione.SelectedIndex = 0
        ' Setting the index raises cbTipo_SelectedIndexChanged. That fills cbID and sets whether
        ' cbAzione is enabled, so cbAzione needs its selection first.
        cbTipo.SelectedIndex = 0
        CaricaImmagine()
        RiempiGriglia()
    End Sub

    Private Sub CaricaImmagine()
        Dim nome As String = IO.Path.Combine(Cartella(), mSinottico.Immagine)
        ' A missing file just leaves the picture empty, with no message.
        If mSinottico.Immagine <> "" AndAlso IO.File.Exists(nome) Then
            pbImmagine.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(nome)))
        Else
            pbImmagine.Image = Nothing
        End If
    End Sub

    Private Sub RiempiGriglia()
        dgwElementi.Rows.Clear()
        For Each el As cElementoSinottico In mSinottico.Elementi
            ' The action column is filled only for commands. Rows follow Elementi's order, which
            ' bRimuovi_Click relies on.
            dgwElementi.Rows.Add(mTipi(el.Tipo), el.ID, el.X, el.Y, If(el.Tipo = cElementoSinottico.TIPO_ELEMENTO.COMANDO, StringaTipoAttività(el.Azione), ""))
        Next
        ' Forces pbImmagine_Paint to redraw the markers for the new element list.
        pbImmagine.Invalidate()
    End Sub

    Private Sub cbTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbTipo.SelectedIndexChanged
        cbID.Items.Clear()
        Select Case CType(cbTipo.SelectedIndex, cElementoSinottico.TIPO_ELEMENTO)
            Case cElementoSinottico.TIPO_ELEMENTO.INGRESSO
                For Each ing As cIngresso In mListaIngressi.Tipi.Values
                    ' The rule is the same as the viewer's group check, but disabled inputs are
                    ' still offered here; the viewer does not show them.
                    If Not mAbilitaGruppi OrElse mUtente Is Nothing OrElse mUtente.AppartieneForza(ing.Gruppi) Then cbID.Items.Add(ing.ID)
                Next
            Case cElementoSinottico.TIPO_ELEMENTO.SINOTTICO
                For Each s As String In mSinottici.Tipi.Keys
                    ' The saved description is compared, so a page cannot link to itself under its
                    ' name as of the last OK.
                    If s <> mSinottico.Descrizione Then cbID.Items.Add(s)
                Next
            Case cElementoSinottico.TIPO_ELEMENTO.COMANDO
                For Each usc As cUscita In mListaUscite.Tipi.Values
                    If Not mAbilitaGruppi OrElse mUtente Is Nothing OrElse mUtente.AppartieneForza(usc.Gruppi) Then cbID.Items.Add(usc.ID)
                Next
        End Select
        ' With no candidates, cbID stays empty and clicks on the image add nothing.
        If cbID.Items.Count > 0 Then cbID.SelectedIndex = 0
        cbAzione.Enabled = cbTipo.SelectedIndex = cElementoSinottico.TIPO_ELEMENTO.COMANDO
    End Sub

    Private Sub bSfoglia_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSfoglia.Click
        Using dlg As New OpenFileDialog With {.Filter = "Immagini|*.bmp;*.jpg;*.jpeg;*.png;*.gif"}
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            ' Only the file name is kept. A file of the same name in Immagini is overwritten.
            Dim nome As String = IO.Path.GetFileName(dlg.FileName)
            Dim dest As String = IO.Path.Combine(Cartella(), nome)
            IO.Directory.CreateDirectory(Cartella())
            ' Paths are compared in full and case-insensitively, so choosing a file already in
            ' Immagini does not copy it onto itself.
            If Not String.Equals(IO.Path.GetFullPath(dlg.FileName), IO.Path.GetFullPath(dest), StringComparison.OrdinalIgnoreCase) Then IO.File.Copy(dlg.FileName, dest, True)
            mSinottico.Immagine = nome
            tbImmagine.Text = nome
            CaricaImmagine()
        End Using
    End Sub

    ''' <summary>
    ''' A click on the image places the chosen element there.
    ''' </summary>
    Private Sub pbImmagine_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pbImmagine.MouseClick
        If cbID.Text = "" Then Exit Sub
        Dim el As New cElementoSinottico
        ' SelectedIndex maps straight to TIPO_ELEMENTO, as in cbTipo_SelectedIndexChanged.
        el.Tipo = cbTipo.SelectedIndex
        el.ID = cbID.Text
        ' These are click coordinates in pbImmagine's client area; the viewer uses them as control
        ' locations on its own picture box.
        el.X = e.X
        el.Y = e.Y
        If el.Tipo = cElementoSinottico.TIPO_ELEMENTO.COMANDO Then el.Azione = mAzioni(cbAzione.SelectedIndex)
        mSinottico.Elementi.Add(el)
        RiempiGriglia()
    End Sub

    Private Sub pbImmagine_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pbImmagine.Paint
        For Each el As cElementoSinottico In mSinottico.Elementi
            ' A 6-by-6 marker sits at the element's point, with the ID drawn 8 pixels to its
            ' right.
            e.Graphics.FillRectangle(Brushes.Yellow, el.X, el.Y, 6, 6)
            e.Graphics.DrawString(el.ID, Font, Brushes.Black, el.X + 8, el.Y - 4)
        Next
    End Sub

    Private Sub bRimuovi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bRimuovi.Click
        If dgwElementi.SelectedRows.Count = 0 Then Exit Sub
        ' Grid rows are built in Elementi's order, so the row index is the element index. Only the
        ' first selected row is removed.
        mSinottico.Elementi.RemoveAt(dgwElementi.SelectedRows(0).Index)
        RiempiGriglia()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        If tbDescrizione.Text.Trim = "" Then
            MsgBox(mDescrNulla, MsgBoxStyle.Information, Text)
        Else
            ' Only the trimmed text is stored; a blank description keeps the dialog open.
            mSinottico.Descrizione = tbDescrizione.Text.Trim
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fSinotticoDlg") Then
            mDescrNulla = Lang.CercaVoce("DescrNulla", mDescrNulla)
            mNuovoSin = Lang.CercaVoce("NuovoSin", mNuovoSin)
            mModificaSin = Lang.CercaVoce("ModificaSin", mModificaSin)
            For i As Integer = 0 To mTipi.Length - 1
                mTipi(i) = Lang.CercaVoce("Tipo" & i, mTipi(i))
            Next
            ' These controls are translated by their Name, like the grid columns below.
            For Each c As Control In New Control() {lDescrizione, lImmagine, lTipo, lID, lAzione, lIstruzioni, bRimuovi}
                c.Text = Lang.CercaVoce(c.Name, c.Text)
            Next
            For Each col As DataGridViewColumn In dgwElementi.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        ' Cancel's text comes from the shared Generali section, whatever the form's own section
        ' held.
        If Lang.SetSection("Generali") Then Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
    End Sub

End Class
