Imports ClassiBase
Imports GestioneUtenti

''' <summary>
''' Edits one output: address, failure notices, maintenance and groups.
''' </summary>
Public Class fUscitaDlg
    Implements IMyDlgFormGroup(Of cUscita, cListaGruppi, cUtente)

    Private mUscita As New cUscita
    ''' <summary>
    ''' This user is handed to the groups control at load.
    ''' </summary>
    Private mUtente As New cUtente
    ''' <summary>
    ''' Its AbilitaGruppi switches on the groups control, the at-least-one-group check and the
    ''' saving of groups.
    ''' </summary>
    Private mListaGruppi As New cListaGruppi
    Private mNuovo As Boolean = True
    Private mListaUscite As New cConfUscite
    Private mListaDispositivi As New cListaDispositivi
    ''' <summary>
    ''' This only enables the maintenance box. The maintenance fields are still loaded and saved
    ''' when it is off.
    ''' </summary>
    Private mAbilitaManutenzione As Boolean = True

    Private mIDNullo As String = "L'ID non può essere vuoto"
    Private mGrNullo As String = "L'uscita deve avere almeno un gruppo di appartenenza"
    Private mDispNonAmm As String = "Dispositivo non ammesso dalla licenza: "
    Private mNuovaUsc As String = "Nuova Uscita"
    Private mModificaUsc As String = "Modifica Uscita"

    Public Property CustomObj() As cUscita Implements IMyDlgForm(Of cUscita).CustomObj
        Get
            Return mUscita
        End Get
        Set(ByVal value As cUscita)
            mUscita = value
        End Set
    End Property
    Public Property Utente() As cUtente Implements IMyDlgFormGroup(Of cUscita, cListaGruppi, cUtente).Utente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property
    Public Property ListaGruppi() As cListaGruppi Implements IMyDlgFormGroup(Of cUscita, cListaGruppi, cUtente).ListaGruppi
        Get
            Return mListaGruppi
        End Get
        Set(ByVal value As cListaGruppi)
            mListaGruppi = value
            ' The list reaches the groups control as soon as it is set.
            ctlGruppi.ListaGruppi = value
        End Set
    End Property
    ''' <summary>
    ''' The outputs being configured, whose licence lock (BloccoDispositivi, BloccoIndirizzi,
    ''' UnicoDispositivo) applies here.
    ''' </summary>
    Public WriteOnly Property ListaUscite() As cConfUscite
        Set(ByVal value As cConfUscite)
            mListaUscite = value
        End Set
    End Property
    Public WriteOnly Property ListaDispositivi() As cListaDispositivi
        Set(ByVal value As cListaDispositivi)
            mListaDispositivi = value
        End Set
    End Property
    Public WriteOnly Property AbilitaManutenzione() As Boolean
        Set(ByVal value As Boolean)
            mAbilitaManutenzione = value
        End Set
    End Property

    Public Function MyShowDialog(ByVal iNuovo As Boolean) As DialogResult Implements IMyDlgForm(Of cUscita).MyShowDialog
        mNuovo = iNuovo
        Return ShowDialog()
    End Function

    Private Sub fUscitaDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Text = If(mNuovo, mNuovaUsc, mModificaUsc)
        cbTipo.Items.Clear()
        ' Only two types are offered. Index 0 is analog and 1 is digital, and ValidaCampi maps the
        ' index back the same way.
        For Each t As cIngresso.TIPO_INGRESSO In New cIngresso.TIPO_INGRESSO() {cIngresso.TIPO_INGRESSO.ANALOGICO, cIngresso.TIPO_INGRESSO.DIGITALE}
            cbTipo.Items.Add(t.ToString)
        Next
        cbDispositivo.Items.Clear()
        ' Several devices may share a model, so each model is listed once.
        For Each d As cDispositivo In mListaDispositivi.Tipi.Values
            If Not cbDispositivo.Items.Contains(d.Modello) Then cbDispositivo.Items.Add(d.Modello)
        Next
        With mUscita
            tbID.Text = .ID
            ' The ID is locked when editing an output that already has one. A new output, or one
            ' with an empty ID, keeps it editable.
            tbID.ReadOnly = Not mNuovo And .ID <> ""
            tbDescrizione.Text = .Descrizione
            cbAbilitato.Checked = .Abilitato
            cbTipo.SelectedIndex = If(.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO, 0, 1)
            ' The text is set directly, so a model that is not in the list still shows and is
            ' saved as it stands.
            cbDispositivo.Text = .Dispositivo
            tbFullAddress.Text = .FullAddress
            ' Under the licence's address lock, only a new output may set its address.
            tbFullAddress.ReadOnly = mListaUscite.BloccoIndirizzi And Not mNuovo
            cbMailFall.Checked = .MailFall
            cbSmsFall.Checked = .SmsFall
            ' The stored value is clamped into the control's range, so a value below Minimum shows
            ' Minimum. OK then saves the clamped value.
            nudTentativi.Value = Math.Max(nudTentativi.Minimum, Math.Min(nudTentativi.Maximum, .TempoTentativi))
            gbManutenzione.Enabled = mAbilitaManutenzione
            cbAbManut.Checked = .AbilitaManutenzione
            cbAbCalibr.Checked = .AbilitaCalibrazione
            nudPrima.Value = Math.Max(nudPrima.Minimum, Math.Min(nudPrima.Maximum, .PrimaNotificaManutenzione))
            nudOgni.Value = Math.Max(nudOgni.Minimum, Math.Min(nudOgni.Maximum, .OgniNotificaManutenzione))
            cbMailManut.Checked = .InviaMailManutenzione
            cbSmsManut.Checked = .InviaSmsManutenzione
            nudMTBM.Value = Math.Max(nudMTBM.Minimum, Math.Min(nudMTBM.Maximum, .MTBM))
        End With
        ' The groups control is disabled when groups are off, but it still receives the output's
        ' groups and the user.
        ctlGruppi.Enabled = mListaGruppi.AbilitaGruppi
        ctlGruppi.Gruppi = mUscita.Gruppi
        ctlGruppi.CtlUtente = True
        ctlGruppi.Utente = mUtente
        ctlGruppi.RefreshCtl()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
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
    ''' All checks run before any field is written. A failed check returns with mUscita unchanged.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        If tbID.Text.Trim = "" Then
            MsgBox(mIDNullo, MsgBoxStyle.Information, Text)
            Return False
        End If
        ' Only an enabled output is held to the licence's single device. The trimmed text must
        ' equal UnicoDispositivo exactly.
        If cbAbilitato.Checked AndAlso mListaUscite.BloccoDispositivi AndAlso cbDispositivo.Text.Trim <> mListaUscite.UnicoDispositivo Then
            MsgBox(mDispNonAmm & cbDispositivo.Text, MsgBoxStyle.Information, Text)
            Return False
        End If
        ' The count is taken from the control's edited groups, not from mUscita.Gruppi.
        If mListaGruppi.AbilitaGruppi AndAlso ctlGruppi.GruppiModificati.Count = 0 Then
            MsgBox(mGrNullo, MsgBoxStyle.Information, Text)
            Return False
        End If
        With mUscita
            .ID = tbID.Text.Trim
            .Descrizione = tbDescrizione.Text.Trim
            .Abilitato = cbAbilitato.Checked
            .TipoIngresso = If(cbTipo.SelectedIndex = 0, cIngresso.TIPO_INGRESSO.ANALOGICO, cIngresso.TIPO_INGRESSO.DIGITALE)
            .Dispositivo = cbDispositivo.Text.Trim
            .FullAddress = tbFullAddress.Text.Trim
            .MailFall = cbMailFall.Checked
            .SmsFall = cbSmsFall.Checked
            .TempoTentativi = CInt(nudTentativi.Value)
            .AbilitaManutenzione = cbAbManut.Checked
            .AbilitaCalibrazione = cbAbCalibr.Checked
            .PrimaNotificaManutenzione = CInt(nudPrima.Value)
            .OgniNotificaManutenzione = CInt(nudOgni.Value)
            .InviaMailManutenzione = cbMailManut.Checked
            .InviaSmsManutenzione = cbSmsManut.Checked
            .MTBM = CInt(nudMTBM.Value)
            ' With groups off, the output keeps the groups it had.
            If mListaGruppi.AbilitaGruppi Then .Gruppi = ctlGruppi.GruppiModificati
        End With
        Return True
    End Function

    ''' <summary>
    ''' The groups control is always translated, even when this dialog's section is missing.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fUscitaDlg") Then
            mIDNullo = Lang.CercaVoce("IDNullo", mIDNullo)
            mGrNullo = Lang.CercaVoce("GrNullo", mGrNullo)
            mDispNonAmm = Lang.CercaVoce("DispNonAmm", mDispNonAmm)
            mNuovaUsc = Lang.CercaVoce("NuovaUsc", mNuovaUsc)
            mModificaUsc = Lang.CercaVoce("ModificaUsc", mModificaUsc)
            For Each l As Control In New Control() {tpGenerale, tpGruppi, lID, lDescrizione, cbAbilitato, lTipo, lDispositivo, lFullAddress, cbMailFall, cbSmsFall, lTentativi, gbManutenzione, cbAbManut, cbAbCalibr, lPrima, lOgni, cbMailManut, cbSmsManut, lMTBM}
                l.Text = Lang.CercaVoce(l.Name, l.Text)
            Next
        End If
        If Lang.SetSection("Generali") Then Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        ctlGruppi.UpdateLanguage(Lang)
    End Sub

End Class
