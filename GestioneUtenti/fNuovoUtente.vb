' Shows a modal dialog that creates or edits one cUtente, and ValidaCampi writes the accepted
' input back into that same instance. The caller sets Utente, ListaGruppi and the policy flags
' before showing the form. Load then fills the controls, and an empty Nome on the incoming user
' switches to new-user mode. The group control gets the user's groups and the full list, and
' picking the third level forces a single group. UpdateLanguage must run before Load for the
' translated title to appear, because Load reads mNuovoUt or mModUt when it sets Me.Text.
Imports ClassiGen
Imports ClassiBase

Public Class fNuovoUtente
    Implements ClassiBase.ILanguage
    ''' <summary>
    ''' Edited in place: once validation passes, ValidaCampi copies the control values into this
    ''' object, so whoever assigned Utente sees the changes through its own reference.
    ''' </summary>
    Private MyUt As New cUtente
    Private mListaGruppi As cListaGruppi
    Private mAbilitaGruppi As Boolean = False
    ''' <summary>
    ''' Minimum password length, checked only in new-user mode; the default of 1 only rejects an
    ''' empty password, which the earlier blank check already catches.
    ''' </summary>
    Private mLenPass As Integer = 1
    Private mCritPass As Boolean = False
    ''' <summary>
    ''' Set by Load from whether the user's Nome is empty; it decides whether the password rules
    ''' apply and whether an expiry date is stamped.
    ''' </summary>
    Private mNuovo As Boolean = False
    Private mAbilitaManutenzione As Boolean = False
    Private mNuovoUt As String = "Nuovo Utente"
    Private mModUt As String = "Modifica Utente"
    Private mNomeNullo As String = "Il campo Nome non può essere nullo"
    Private mPassNulla As String = "Il campo Password non può essere nullo"
    Private mPassNonCrit As String = "La password non rispetta il criterio di complessità"
    ''' <summary>
    ''' The {0} placeholder is filled with mLenPass through String.Format, so a translated text must
    ''' keep it.
    ''' </summary>
    Private mPassNonLen As String = "La password deve essere di almeno {0} caratteri"
    Private mUtGruppo As String = "L'utente deve avere almeno un gruppo di appartenenza"

    Public Property Utente() As cUtente
        Get
            Return MyUt
        End Get
        Set(ByVal value As cUtente)
            MyUt = value
            ' Pushes the groups into the control at once; Load assigns them again before
            ' RefreshCtl, so setting Utente before or after ListaGruppi both work.
            ctlGruppi.Gruppi = MyUt.Gruppi
        End Set
    End Property

    Public Property ListaGruppi() As cListaGruppi
        Get
            Return mListaGruppi
        End Get
        Set(ByVal value As cListaGruppi)
            mListaGruppi = value
            ctlGruppi.ListaGruppi = mListaGruppi
        End Set
    End Property

    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property

    Public Property LenPass() As Integer
        Get
            Return mLenPass
        End Get
        Set(ByVal value As Integer)
            mLenPass = value
        End Set
    End Property

    Public Property CritPass() As Boolean
        Get
            Return mCritPass
        End Get
        Set(ByVal value As Boolean)
            mCritPass = value
        End Set
    End Property

    Public Property AbilitaManutenzione() As Boolean
        Get
            Return mAbilitaManutenzione
        End Get
        Set(ByVal value As Boolean)
            mAbilitaManutenzione = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ValidaCampi() Then
            ' The dialog closes only when every check passes; a failed check shows its message and
            ' leaves the form open for correction.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub fNuovoUtente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        cbLivello.Items.Clear()
        If mAbilitaManutenzione Then
            ' Entry 0 of StringaTipoLivello is never listed, so combo index i shows entry i+1 and
            ' matches Livello i+1. Maintenance mode lists every later entry, otherwise only
            ' entries 1 to 3.
            For i = 1 To StringaTipoLivello.Length - 1
                cbLivello.Items.Add(StringaTipoLivello(i))
            Next
        Else
            For i = 1 To 3
                cbLivello.Items.Add(StringaTipoLivello(i))
            Next
        End If
        ' An empty Nome marks a new user, who gets default values: enabled, first-change required,
        ' and expiry on after 30 days.
        If MyUt.Nome = "" Then
            mNuovo = True
            Me.Text = mNuovoUt
            cbAbilita.Checked = True
            tNome.Text = ""
            cbLivello.SelectedIndex = 0
            tPassword.Text = ""
            tPassword.Enabled = True
            cbPrimaModifica.Checked = True
            cbScadenza.Checked = True
            nudScadenza.Value = 30
        Else
            mNuovo = False
            Me.Text = mModUt
            cbAbilita.Checked = MyUt.Abilitato
            tNome.Text = MyUt.Nome
            ' Level to index, e.g. Livello 3 gives index 2; the level must fall within the entries
            ' listed above.
            cbLivello.SelectedIndex = MyUt.Livello - 1
            tPassword.Text = MyUt.Password
            ' An existing password is shown but locked, which is why the length and complexity
            ' rules below run only for new users.
            tPassword.Enabled = False
            cbPrimaModifica.Checked = MyUt.ModificaPrima
            If MyUt.IntervalloScadenza > 0 Then
                cbScadenza.Checked = True
                nudScadenza.Enabled = True
                nudScadenza.Value = MyUt.IntervalloScadenza
            Else
                cbScadenza.Checked = False
                nudScadenza.Enabled = False
                ' With expiry off, the box still holds 30, so turning the checkbox on offers a
                ' sensible value.
                nudScadenza.Value = 30
            End If
        End If

        If mAbilitaGruppi Then
            ' An administrator's groups are shown but locked even when group management is on.
            If MyUt.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE Then
                ctlGruppi.Enabled = False
            Else
                ctlGruppi.Enabled = True
            End If
        Else
            ctlGruppi.Enabled = False
        End If
        ctlGruppi.Gruppi = MyUt.Gruppi
        ctlGruppi.RefreshCtl()
    End Sub

    ''' <summary>
    ''' The checks run in order and the first failure shows its message and returns False before any
    ''' field of MyUt is written.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        ValidaCampi = True
        If tNome.Text.Trim() = "" Then
            MsgBox(mNomeNullo, MsgBoxStyle.Information, Me.Text)
            ValidaCampi = False
            Exit Function
        End If
        If tPassword.Text.Trim() = "" Then
            MsgBox(mPassNulla, MsgBoxStyle.Information, Me.Text)
            ValidaCampi = False
            Exit Function
        End If
        If mNuovo Then
            If mCritPass Then
                ' The complexity test receives both the trimmed password and the trimmed name.
                If Not cListaUtenti.SoddisfaCriterio(tPassword.Text.Trim, tNome.Text.Trim) Then
                    MsgBox(mPassNonCrit, MsgBoxStyle.Information, Me.Text)
                    ValidaCampi = False
                    Exit Function
                End If
            End If
            ' For example, mLenPass 8 and password "abc" give 3 < 8, so the message reads with 8
            ' in place of {0}.
            If tPassword.Text.Trim.Length < mLenPass Then
                MsgBox(String.Format(mPassNonLen, mLenPass), MsgBoxStyle.Information, Me.Text)
                ValidaCampi = False
                Exit Function
            End If
        End If
        If mAbilitaGruppi Then
            If ctlGruppi.GruppiModificati.Count = 0 Then
                MsgBox(mUtGruppo, MsgBoxStyle.Information, Me.Text)
                ValidaCampi = False
                Exit Function
            Else
                MyUt.Gruppi = ctlGruppi.GruppiModificati
                ' Index 2 is level 3; its groups are reset to the single entry added with 1 and
                ' "1", the same entry cbLivello_SelectedIndexChanged puts in the control.
                If cbLivello.SelectedIndex = 2 Then
                    MyUt.Gruppi.Clear()
                    MyUt.Gruppi.Add(1, "1")
                End If
            End If
        End If
        ' Computed before the With block overwrites IntervalloScadenza, because it needs the
        ' interval the user had on entry.
        Dim impostaScadenza As Boolean = mNuovo OrElse MyUt.IntervalloScadenza <= 0
        With MyUt
            .Nome = tNome.Text.Trim
            .Abilitato = cbAbilita.Checked
            .ModificaPrima = cbPrimaModifica.Checked
            If cbScadenza.Checked Then
                .IntervalloScadenza = nudScadenza.Value
            Else
                .IntervalloScadenza = 0
            End If
            .Password = tPassword.Text.Trim
            ' The inverse of the Load mapping: index 0 is stored as Livello 1.
            .Livello = cbLivello.SelectedIndex + 1
            If .IntervalloScadenza > 0 AndAlso impostaScadenza Then
                ' An expiry date is set only for a new user or when expiry is newly enabled;
                ' otherwise the previous TempoScadenza is kept. For example, 30 days gives now
                ' plus 30 days.
                .TempoScadenza = Now().AddDays(.IntervalloScadenza)
            End If
        End With
    End Function

    Private Sub cbScadenza_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbScadenza.CheckedChanged
        ' The day count can only be edited while expiry is checked; its value is ignored when
        ' saving otherwise.
        If cbScadenza.Checked Then
            nudScadenza.Enabled = True
        Else
            nudScadenza.Enabled = False
        End If
    End Sub

    Private Sub cbLivello_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLivello.SelectedIndexChanged
        If mAbilitaGruppi Then
            ' Choosing the third level locks the group control and fills it with the one fixed
            ' group, so the group count check in ValidaCampi passes.
            If cbLivello.SelectedIndex = 2 Then
                ctlGruppi.Enabled = False
                ctlGruppi.GruppiModificati.Clear()
                ctlGruppi.GruppiModificati.Add(1, "1")
                ctlGruppi.RefreshCtl()
            Else
                ctlGruppi.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each CercaVoce call gets the current text as its fallback, so a missing key keeps the
    ''' existing wording. Shared button text comes from the "Generali" section, and the group
    ''' control is translated last.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fNuovoUtente") Then
            mNuovoUt = Lang.CercaVoce("NuovoUt", mNuovoUt)
            mModUt = Lang.CercaVoce("ModUt", mModUt)
            mNomeNullo = Lang.CercaVoce("NomeNullo", mNomeNullo)
            mPassNulla = Lang.CercaVoce("PassNulla", mPassNulla)
            mPassNonCrit = Lang.CercaVoce("PassNonCrit", mPassNonCrit)
            mPassNonLen = Lang.CercaVoce("PassNonLen", mPassNonLen)
            mUtGruppo = Lang.CercaVoce("UtGruppo", mUtGruppo)

            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)
            cbPrimaModifica.Text = Lang.CercaVoce("cbPrimaModifica", cbPrimaModifica.Text)
            cbScadenza.Text = Lang.CercaVoce("cbScadenza", cbScadenza.Text)
            cbAbilita.Text = Lang.CercaVoce("cbAbilita", cbAbilita.Text)
            Label4.Text = Lang.CercaVoce("label4", Label4.Text)
        End If
        If Lang.SetSection("Generali") Then
            Cancel_Button.Text = Lang.CercaVoce("bAnnulla", Cancel_Button.Text)
        End If
        ctlGruppi.UpdateLanguage(Lang)
    End Sub
End Class
