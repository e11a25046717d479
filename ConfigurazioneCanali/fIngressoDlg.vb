Imports ClassiBase
Imports GestioneUtenti

''' <summary>
''' Edits one input: general data, the five alarm slots, files / webcams / maintenance, groups
''' and labels. The lists the combos show are handed over by fConfCanaliClass before showing.
''' </summary>
Public Class fIngressoDlg
    Implements IMyDlgFormGroup(Of cMainIngresso, cListaGruppi, cUtente)

    ''' <summary>
    ''' The input being edited; it is replaced by a validated copy only when OK passes, so callers
    ''' must read CustomObj after OK rather than keep the object they set.
    ''' </summary>
    Private mIngresso As New cMainIngresso
    Private mUtente As New cUtente
    Private mListaGruppi As New cListaGruppi
    ''' <summary>
    ''' True until MyShowDialog sets it; Load and ValidaCampi read it for the title, the ID and
    ''' address locks and the licence check.
    ''' </summary>
    Private mNuovo As Boolean = True
    ''' <summary>
    ''' These empty lists stand until fConfCanaliClass hands over its own; without that the combos
    ''' open empty.
    ''' </summary>
    Private mListaUscite As New cConfUscite
    Private mListaCriticita As New cListaCriticita
    Private mListaDispositivi As New cListaDispositivi
    Private mListaIngressi As New cConfCanali
    ''' <summary>
    ''' Locks the address only when an existing input is edited.
    ''' </summary>
    Private mBloccoIndirizzi As Boolean
    Private mAbilitaManutenzione As Boolean = True

    ''' <summary>
    ''' Default messages and titles; UpdateLanguage may replace them.
    ''' </summary>
    Private mIDNullo As String = "L'ID non può essere vuoto"
    Private mGrNullo As String = "L'ingresso deve avere almeno un gruppo di appartenenza"
    Private mSoglie As String = "Le soglie di allarme non sono coerenti: controllare l'allarme "
    Private mMaxIng As String = "Raggiunto il numero massimo di ingressi abilitati per la licenza"
    Private mDispNonAmm As String = "Dispositivo non ammesso dalla licenza: "
    Private mNumero As String = "Valore non numerico: "
    Private mNuovoIng As String = "Nuovo Ingresso"
    Private mModificaIng As String = "Modifica Ingresso"

    Public Property CustomObj() As cMainIngresso Implements IMyDlgForm(Of cMainIngresso).CustomObj
        Get
            Return mIngresso
        End Get
        Set(ByVal value As cMainIngresso)
            mIngresso = value
        End Set
    End Property
    Public Property Utente() As cUtente Implements IMyDlgFormGroup(Of cMainIngresso, cListaGruppi, cUtente).Utente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property
    Public Property ListaGruppi() As cListaGruppi Implements IMyDlgFormGroup(Of cMainIngresso, cListaGruppi, cUtente).ListaGruppi
        Get
            Return mListaGruppi
        End Get
        Set(ByVal value As cListaGruppi)
            mListaGruppi = value
            ' The groups control receives the same list at once.
            ctlGruppi.ListaGruppi = value
        End Set
    End Property
    Public WriteOnly Property ListaUscite() As cConfUscite
        Set(ByVal value As cConfUscite)
            mListaUscite = value
        End Set
    End Property
    Public WriteOnly Property ListaCriticita() As cListaCriticita
        Set(ByVal value As cListaCriticita)
            mListaCriticita = value
        End Set
    End Property
    Public WriteOnly Property ListaDispositivi() As cListaDispositivi
        Set(ByVal value As cListaDispositivi)
            mListaDispositivi = value
        End Set
    End Property
    ''' <summary>
    ''' The other inputs: the licence's MaxIngressi, BloccoDispositivi and UnicoDispositivo are
    ''' read from it, and the totalizer source is chosen among them.
    ''' </summary>
    Public WriteOnly Property ListaIngressi() As cConfCanali
        Set(ByVal value As cConfCanali)
            ' Read on OK for BloccoDispositivi, UnicoDispositivo and PuoAbilitare; its IDs also
            ' fill the source combo and the output columns.
            mListaIngressi = value
        End Set
    End Property
    Public WriteOnly Property BloccoIndirizzi() As Boolean
        Set(ByVal value As Boolean)
            mBloccoIndirizzi = value
        End Set
    End Property
    Public WriteOnly Property AbilitaManutenzione() As Boolean
        Set(ByVal value As Boolean)
            mAbilitaManutenzione = value
        End Set
    End Property

    Public Function MyShowDialog(ByVal iNuovo As Boolean) As DialogResult Implements IMyDlgForm(Of cMainIngresso).MyShowDialog
        ' Set before ShowDialog because the Load handler reads it.
        mNuovo = iNuovo
        Return ShowDialog()
    End Function

    Private Sub fIngressoDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(mNuovo, mNuovoIng, mModificaIng)
        cbTipo.Items.Clear()
        ' SelectedIndex is later set from TipoIngresso and read back into it, so the enum values
        ' must run 0, 1, 2 in order without gaps.
        For Each t As cIngresso.TIPO_INGRESSO In [Enum].GetValues(GetType(cIngresso.TIPO_INGRESSO))
            cbTipo.Items.Add(t.ToString)
        Next
        cbDispositivo.Items.Clear()
        For Each d As cDispositivo In mListaDispositivi.Tipi.Values
            ' Devices are listed by model, each model once however many devices share it.
            If Not cbDispositivo.Items.Contains(d.Modello) Then cbDispositivo.Items.Add(d.Modello)
        Next
        cbSorgente.Items.Clear()
        ' The empty first entry stands for no source.
        cbSorgente.Items.Add("")
        For Each s As String In mListaIngressi.Tipi.Keys
            cbSorgente.Items.Add(s)
        Next
        colTipoAll.Items.Clear()
        ' An item's index equals the alarm type's value, with "-" at 0 for no alarm; ValidaCampi
        ' turns the chosen text back into the type with IndexOf.
        For a As Integer = 0 To cIngresso.TIPO_ALLARME.Errore_Com
            colTipoAll.Items.Add(If(a = 0, "-", StringaTipoAllarme(a)))
        Next
        colCriticita.Items.Clear()
        For Each c As Criticita In mListaCriticita.Tipi.Values
            ' Each item is "ID Nome", e.g. ID 3 and Nome "Alta" give "3 Alta"; ValidaCampi reads
            ' the ID back from the text before the first space.
            colCriticita.Items.Add(c.ID & " " & c.Nome)
        Next
        For Each col As DataGridViewComboBoxColumn In New DataGridViewComboBoxColumn() {colAtt1, colAtt2}
            col.Items.Clear()
            ' An item's index equals the activity's value, up to ECC_SET.
            For a As Integer = 0 To cIngresso.TIPO_ATTIVITA.ECC_SET
                col.Items.Add(StringaTipoAttività(a))
            Next
        Next
        For Each col As DataGridViewComboBoxColumn In New DataGridViewComboBoxColumn() {colUsc1, colUsc2}
            col.Items.Clear()
            ' The empty entry first means no output; the input IDs follow the outputs, each name
            ' once.
            col.Items.Add("")
            For Each s As String In mListaUscite.Tipi.Keys
                col.Items.Add(s)
            Next
            For Each s As String In mListaIngressi.Tipi.Keys
                If Not col.Items.Contains(s) Then col.Items.Add(s)
            Next
        Next
        colWcStato.Items.Clear()
        For Each w As VariabiliGlobali.TIPO_WEBCAM In [Enum].GetValues(GetType(VariabiliGlobali.TIPO_WEBCAM))
            colWcStato.Items.Add(w.ToString)
        Next
        With mIngresso
            tbID.Text = .ID
            ' The ID stays editable for a new input, and for an existing one only while it is
            ' empty.
            tbID.ReadOnly = Not mNuovo And .ID <> ""
            tbDescrizione.Text = .Descrizione
            cbAbilitato.Checked = .Abilitato
            cbTipo.SelectedIndex = .TipoIngresso
            cbDispositivo.Text = .Dispositivo
            tbFullAddress.Text = .FullAddress
            ' The address is locked only when BloccoIndirizzi is on and an existing input is
            ' edited; a new input can always get one.
            tbFullAddress.ReadOnly = mBloccoIndirizzi And Not mNuovo
            tbUM.Text = .UM
            ' Clamped into the control's range, since setting Value outside it throws; e.g. with
            ' Maximum 6 a stored 9 shows as 6, and OK then saves 6.
            nudDecimali.Value = Math.Max(nudDecimali.Minimum, Math.Min(nudDecimali.Maximum, .Decimali))
            nudTempoCamp.Value = Math.Max(nudTempoCamp.Minimum, Math.Min(nudTempoCamp.Maximum, .TempoCampionamento))
            cbDataLogger.Checked = .DataLogger
            tbFormula.Text = .Formula
            cbSorgente.Text = .Sorgente
            dgwAllarmi.Rows.Clear()
            For i As Integer = 0 To cIngresso.NUM_ALLARMI - 1
                ' Activity indexes are capped at the last item, so a value past ECC_SET shows the
                ' last activity instead of failing; the criticality shows empty when its ID is not
                ' in the list.
                dgwAllarmi.Rows.Add(i + 1, colTipoAll.Items(.Allarme(i)), .SetPoint(i).ToString, .Ritardo(i).ToString, NomeCriticita(.Criticita(i)), _
                                    colAtt1.Items(Math.Min(.Attivita1(i), colAtt1.Items.Count - 1)), .Uscita1(i), colAtt2.Items(Math.Min(.Attivita2(i), colAtt2.Items.Count - 1)), .Uscita2(i))
                ' Stored outputs missing from the lists are added, so the combo cells can hold
                ' them.
                If Not colUsc1.Items.Contains(.Uscita1(i)) Then colUsc1.Items.Add(.Uscita1(i))
                If Not colUsc2.Items.Contains(.Uscita2(i)) Then colUsc2.Items.Add(.Uscita2(i))
            Next
            ' The communication slot's type is fixed.
            dgwAllarmi.Rows(4).Cells(1).ReadOnly = True
            ' The fifth slot's set point is locked as well; its type is kept from the stored input
            ' because ValidaCampi reads types for the first four slots only.
            dgwAllarmi.Rows(4).Cells(2).ReadOnly = True
            tbImmagine.Text = .Immagine
            tbProcedura.Text = .Procedura
            tbVarie.Text = .Varie
            dgwWebCam.Rows.Clear()
            For i As Integer = 0 To cIngresso.NUM_WEBCAM - 1
                ' One row per webcam slot; the state and the rate go in as text.
                dgwWebCam.Rows.Add(i + 1, .WebCamStato(i).ToString, .WebCamDevice(i), .WebCamRate(i).ToString, .WebCamImageUri(i), .WebCamAbilitaCredenziali(i), .WebCamUserName(i), .WebCamPassword(i), .WebCamDomain(i))
            Next
            ' When maintenance is not allowed the group is disabled, but its values are still
            ' shown and written back on OK.
            gbManutenzione.Enabled = mAbilitaManutenzione
            cbAbManut.Checked = .AbilitaManutenzione
            cbAbCalibr.Checked = .AbilitaCalibrazione
            nudPrima.Value = Math.Max(nudPrima.Minimum, Math.Min(nudPrima.Maximum, .PrimaNotificaManutenzione))
            nudOgni.Value = Math.Max(nudOgni.Minimum, Math.Min(nudOgni.Maximum, .OgniNotificaManutenzione))
            cbMailManut.Checked = .InviaMailManutenzione
            cbSmsManut.Checked = .InviaSmsManutenzione
            nudMTBM.Value = Math.Max(nudMTBM.Minimum, Math.Min(nudMTBM.Maximum, .MTBM))
        End With
        ' The groups control is disabled when groups are off; ValidaCampi then leaves the groups
        ' unchanged.
        ctlGruppi.Enabled = mListaGruppi.AbilitaGruppi
        ctlGruppi.Gruppi = mIngresso.Gruppi
        ctlGruppi.CtlUtente = True
        ctlGruppi.Utente = mUtente
        ctlGruppi.RefreshCtl()
        ctlEtichette.ListaEtichette = mIngresso.ListaEtichette
        ' The labels control uses the stored number of decimals, not a value changed in this
        ' dialog.
        ctlEtichette.Decimali = mIngresso.Decimali
        ctlEtichette.RefreshGrid()
    End Sub

    Private Function NomeCriticita(ByVal iID As Short) As String
        Dim c As Criticita = mListaCriticita.GetByID(iID)
        ' An ID missing from the list gives Nothing, so the cell stays empty and OK saves
        ' criticality 0 for it.
        If c Is Nothing Then Return Nothing
        Return c.ID & " " & c.Nome
    End Function

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' When a check fails, the dialog stays open with the user's entries.
        If ValidaCampi() Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Reads the controls into a copy and stores it only when every check passes.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        ' Checked before anything is copied, so a blank ID stops at once.
        If tbID.Text.Trim = "" Then
            MsgBox(mIDNullo, MsgBoxStyle.Information, Text)
            Return False
        End If
        ' Works on a copy, so a failed check leaves the stored input untouched and Cancel keeps it
        ' as it was.
        Dim p As cMainIngresso = CType(mIngresso.CloneMe, cMainIngresso)
        p.ID = tbID.Text.Trim
        p.Descrizione = tbDescrizione.Text.Trim
        p.Abilitato = cbAbilitato.Checked
        p.TipoIngresso = cbTipo.SelectedIndex
        p.Dispositivo = cbDispositivo.Text.Trim
        p.FullAddress = tbFullAddress.Text.Trim
        p.UM = tbUM.Text.Trim
        p.Decimali = CInt(nudDecimali.Value)
        p.TempoCampionamento = CInt(nudTempoCamp.Value)
        p.DataLogger = cbDataLogger.Checked
        p.Formula = tbFormula.Text.Trim
        p.Sorgente = cbSorgente.Text.Trim
        For i As Integer = 0 To cIngresso.NUM_ALLARMI - 1
            Dim c As DataGridViewCellCollection = dgwAllarmi.Rows(i).Cells
            ' Only the first four slots take their type from the grid; IndexOf gives -1 for text
            ' not in the list.
            If i < 4 Then p.Allarme(i) = colTipoAll.Items.IndexOf(c(1).Value)
            ' Both the set point and the delay must be numeric; the message counts slots from 1,
            ' e.g. the third row shows 3.
            If Not IsNumeric(c(2).Value) Or Not IsNumeric(c(3).Value) Then
                MsgBox(mNumero & (i + 1), MsgBoxStyle.Information, Text)
                Return False
            End If
            p.SetPoint(i) = CSng(c(2).Value)
            p.Ritardo(i) = CInt(c(3).Value)
            ' The criticality ID is the text before the first space, e.g. "3 Alta" gives 3; a cell
            ' with no value gives 0.
            p.Criticita(i) = If(c(4).Value Is Nothing, 0, CShort(Split(c(4).Value.ToString, " ")(0)))
            p.Attivita1(i) = colAtt1.Items.IndexOf(c(5).Value)
            ' An output cell with no value gives "".
            p.Uscita1(i) = If(c(6).Value, "").ToString
            p.Attivita2(i) = colAtt2.Items.IndexOf(c(7).Value)
            p.Uscita2(i) = If(c(8).Value, "").ToString
        Next
        ' VerificaSoglie gives the index of a slot that fails its check, or a negative number when
        ' all pass; the message counts from 1, e.g. 1 becomes 2.
        Dim errato As Integer = p.VerificaSoglie()
        If errato >= 0 Then
            MsgBox(mSoglie & (errato + 1), MsgBoxStyle.Information, Text)
            Return False
        End If
        p.Immagine = tbImmagine.Text.Trim
        p.Procedura = tbProcedura.Text.Trim
        p.Varie = tbVarie.Text.Trim
        For i As Integer = 0 To cIngresso.NUM_WEBCAM - 1
            Dim c As DataGridViewCellCollection = dgwWebCam.Rows(i).Cells
            ' The state text chosen in the combo is parsed back into TIPO_WEBCAM.
            p.WebCamStato(i) = [Enum].Parse(GetType(VariabiliGlobali.TIPO_WEBCAM), c(1).Value.ToString)
            p.WebCamDevice(i) = If(c(2).Value, "").ToString
            ' A non-numeric rate falls back to 1000.
            p.WebCamRate(i) = If(IsNumeric(c(3).Value), CInt(c(3).Value), 1000)
            p.WebCamImageUri(i) = If(c(4).Value, "").ToString
            ' CBool of a cell with no value (Nothing) gives False.
            p.WebCamAbilitaCredenziali(i) = CBool(c(5).Value)
            p.WebCamUserName(i) = If(c(6).Value, "").ToString
            p.WebCamPassword(i) = If(c(7).Value, "").ToString
            p.WebCamDomain(i) = If(c(8).Value, "").ToString
        Next
        p.AbilitaManutenzione = cbAbManut.Checked
        p.AbilitaCalibrazione = cbAbCalibr.Checked
        p.PrimaNotificaManutenzione = CInt(nudPrima.Value)
        p.OgniNotificaManutenzione = CInt(nudOgni.Value)
        p.InviaMailManutenzione = cbMailManut.Checked
        p.InviaSmsManutenzione = cbSmsManut.Checked
        p.MTBM = CInt(nudMTBM.Value)
        ' Licence checks apply only to enabled inputs: a disabled input may name any device and is
        ' not counted.
        If p.Abilitato Then
            If mListaIngressi.BloccoDispositivi AndAlso p.Dispositivo <> mListaIngressi.UnicoDispositivo Then
                MsgBox(mDispNonAmm & p.Dispositivo, MsgBoxStyle.Information, Text)
                Return False
            End If
            ' PuoAbilitare gets the edited input's stored ID, or "" for a new input, not the ID
            ' typed in the dialog.
            If Not mListaIngressi.PuoAbilitare(If(mNuovo, "", mIngresso.ID)) Then
                MsgBox(mMaxIng, MsgBoxStyle.Information, Text)
                Return False
            End If
        End If
        ' Groups are required only when groups are on; otherwise the copy keeps the groups it was
        ' cloned with.
        If mListaGruppi.AbilitaGruppi Then
            If ctlGruppi.GruppiModificati.Count = 0 Then
                MsgBox(mGrNullo, MsgBoxStyle.Information, Text)
                Return False
            End If
            p.Gruppi = ctlGruppi.GruppiModificati
        End If
        ' The only place where the edited input is replaced.
        mIngresso = p
        Return True
    End Function

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' Messages, tab texts, control texts and headers change only when the dialog's section
        ' exists; each is looked up by its control or column Name.
        If Lang.SetSection("fIngressoDlg") Then
            mIDNullo = Lang.CercaVoce("IDNullo", mIDNullo)
            mGrNullo = Lang.CercaVoce("GrNullo", mGrNullo)
            mSoglie = Lang.CercaVoce("Soglie", mSoglie)
            mMaxIng = Lang.CercaVoce("MaxIng", mMaxIng)
            mDispNonAmm = Lang.CercaVoce("DispNonAmm", mDispNonAmm)
            mNumero = Lang.CercaVoce("Numero", mNumero)
            mNuovoIng = Lang.CercaVoce("NuovoIng", mNuovoIng)
            mModificaIng = Lang.CercaVoce("ModificaIng", mModificaIng)
            For Each t As TabPage In tcIngresso.TabPages
                t.Text = Lang.CercaVoce(t.Name, t.Text)
            Next
            For Each l As Control In New Control() {lID, lDescrizione, cbAbilitato, lTipo, lDispositivo, lFullAddress, lUM, lDecimali, lTempoCamp, cbDataLogger, lFormula, lSorgente, lImmagine, lProcedura, lVarie, gbManutenzione, cbAbManut, cbAbCalibr, lPrima, lOgni, cbMailManut, cbSmsManut, lMTBM}
                l.Text = Lang.CercaVoce(l.Name, l.Text)
            Next
            For Each col As DataGridViewColumn In dgwAllarmi.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
            For Each col As DataGridViewColumn In dgwWebCam.Columns
                col.HeaderText = Lang.CercaVoce(col.Name, col.HeaderText)
            Next
        End If
        ' The Cancel caption comes from the shared section.
        If Lang.SetSection("Generali") Then Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        ' The child controls translate themselves with the same Lang, whether or not the dialog's
        ' section exists.
        ctlGruppi.UpdateLanguage(Lang)
        ctlEtichette.UpdateLanguage(Lang)
    End Sub

End Class
