' Provides a form whose button stops any sound playing through My.Computer.Audio and then closes
' the form.
Option Strict On

Public Class fTacitaSonoro

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bTacita.Click
        My.Computer.Audio.Stop()
        Close()
    End Sub
End Class
