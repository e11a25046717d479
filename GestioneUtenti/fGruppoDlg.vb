' Edits the name of one cGruppo in place: the caller sets Gruppo before showing the dialog, Load
' picks the new or edit title from whether the name is empty, and OK trims the text and writes it
' back only when it is not blank. Cancel leaves the object untouched. UpdateLanguage replaces the
' caption and messages from a cLanguage and reapplies the title, so it works whether called before
' or after loading.
Imports ClassiBase

Public Class fGruppoDlg
    Implements ILanguage

    Private mGruppo As cGruppo = New cGruppo
    Private mIndVuoto As String = "Il nome del gruppo non può essere vuoto"
    Private mMsgBoxCap As String = "Attenzione"
    Private mNuovo As String = "Nuovo Gruppo"
    Private mModifica As String = "Modifica Gruppo"

    Public Property Gruppo As cGruppo
        Get
            Return mGruppo
        End Get
        Set(value As cGruppo)
            mGruppo = value
        End Set
    End Property
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A blank or spaces-only entry keeps the dialog open and the name unchanged.
        If Trim(Me.tbMail.Text) = "" Then
            MsgBox(mIndVuoto, MsgBoxStyle.Information, mMsgBoxCap)
            Exit Sub
        End If
        mGruppo.Nome = Trim(Me.tbMail.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub fMailDlg_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' In VB a Nothing name also compares equal to "", so a fresh group opens as new.
        If mGruppo.Nome = "" Then
            Me.Text = mNuovo
        Else
            Me.Text = mModifica
            Me.tbMail.Text = mGruppo.Nome
        End If
        tbMail.Select()
    End Sub

    Public Sub UpdateLanguage(Lang As cLanguage) Implements ILanguage.UpdateLanguage
        Dim MySect As cLangSection

        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        End If

        If Lang.ContainsKey("fGroupDlg") Then
            MySect = Lang("fGroupDlg")
            If MySect.ContainsKey("IndVuoto") Then
                mIndVuoto = MySect("IndVuoto").Valore
            End If
            If MySect.ContainsKey("NuovoGr") Then
                mNuovo = MySect("NuovoGr").Valore
            End If
            If MySect.ContainsKey("ModificaGr") Then
                mModifica = MySect("ModificaGr").Valore
            End If
            ' Repeats the title choice from Load, so a language change after display also updates
            ' the caption; this happens only when the fGroupDlg section exists.
            If mGruppo.Nome = "" Then
                Me.Text = mNuovo
            Else
                Me.Text = mModifica
                Me.tbMail.Text = mGruppo.Nome
            End If

        End If
    End Sub
End Class
