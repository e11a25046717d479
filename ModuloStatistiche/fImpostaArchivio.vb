' Dialog whose OK and Cancel buttons set the matching DialogResult and close the form, and which
' relabels itself through a language object.
Imports System.Windows.Forms
Imports ClassiBase

Public Class fImpostaArchivio
    Implements ILanguage

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

     ''' <summary>
     ''' Each lookup receives the control's current text, and a section that SetSection does not
     ''' select leaves its texts unchanged.
     ''' </summary>
     Public Sub UpdateLanguage(Lang As cLanguage) Implements ILanguage.UpdateLanguage
        With Lang
            If .SetSection("fImpostaArchivio") Then
                Me.Text = .CercaVoce("Title", Me.Text)
            End If

            If .SetSection("Generali") Then
                Me.Cancel_Button.Text = .CercaVoce("bCancel", Me.Cancel_Button.Text)
            End If
        End With
     End Sub
End Class
