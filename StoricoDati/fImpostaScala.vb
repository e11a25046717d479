' Dialog for choosing a lower and upper scale limit; OK closes it with DialogResult.OK only when
' the lower value is strictly below the upper one, otherwise a warning is shown and it stays open.
' UpdateLanguage replaces the warning and captions from language sections.
Imports ClassiBase

Public Class fImpostaScala
    Implements ILanguage

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Equal values are rejected too, so an accepted range never has zero width.
        If nudInf.Value >= nudSup.Value Then
            MsgBox(mPrec, MsgBoxStyle.OkOnly, Me.Text)
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Warning text; UpdateLanguage may overwrite it.
    ''' </summary>
    Private mPrec As String = "Il valore di limite inferiore deve essere più piccolo di quello di limite superiore."
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage

        If Lang.SetSection("fImpostaScala") Then
            mPrec = Lang.CercaVoce("Prec", mPrec)

            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
        End If
        ' The Cancel caption is read from the "Generali" section rather than this form's own
        ' section.
        If Lang.SetSection("Generali") Then
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        End If
    End Sub


End Class
