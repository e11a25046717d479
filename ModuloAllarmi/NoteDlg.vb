Imports ClassiBase

''' <summary>
''' Asks for the note that a criticality with RichiediNotaAcc wants with an acknowledgement.
''' OK is refused while the note is empty.
''' </summary>
Public Class NoteDlg
    Implements ILanguage

    Private mNoNota As String = "Inserire una nota per accettare l'allarme"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If tNote.Text.Trim = "" Then
            MsgBox(mNoNota, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("NoteDlg") Then
            mNoNota = Lang.CercaVoce("NoNota", mNoNota)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            lNote.Text = Lang.CercaVoce("lNote", lNote.Text)
            OK_Button.Text = Lang.CercaVoce("OK_Button", OK_Button.Text)
            Cancel_Button.Text = Lang.CercaVoce("Cancel_Button", Cancel_Button.Text)
        End If
    End Sub
End Class
