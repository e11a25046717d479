''' <summary>
''' Base dialog whose OK button closes with DialogResult.OK only when the subclass's ValidaCampi
''' returns True; otherwise the dialog stays open. Cancel always closes it with DialogResult.Cancel.
''' </summary>
Public MustInherit Class fNewObj


    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ValidaCampi() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Protected MustOverride Function ValidaCampi() As Boolean
End Class
