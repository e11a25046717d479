''' <summary>
''' Form whose load handler sets the window title and header text for the meteo station.
''' </summary>
Public Class fSM1WMeteo
    Private Sub fSM1WMeteo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "CALRAVEL Driver for Smart1 Meteo Station"
        Me.lblHeader.Text = "Smart1 Meteo Station"
    End Sub
End Class
