''' <summary>
''' Information window whose only button closes it.
''' </summary>
Public Class fInfo

  Private Sub bChiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bChiudi.Click
    Me.Close()
  End Sub
End Class
