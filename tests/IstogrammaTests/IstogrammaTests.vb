Imports System.Collections.Generic
Imports Istogramma
Imports Xunit

' IstCtl is a Windows Forms control: run under xvfb-run -a.
Public Class IstogrammaTests
    ' The control's layout: 4 px margins, bars standing on a base line 30 px above the bottom,
    ' the tallest (MaxValue) bar being the height minus 100 px.
    Private Function Disegna(ByVal valori() As Single, ByVal max As Single) As Bitmap
        Dim ctl As New IstCtl
        ctl.BarList = New List(Of cIstoElement)
        For Each v As Single In valori
            ctl.BarList.Add(New cIstoElement With {.BarValue = v, .CapSup = v & "%", .CapInf = "0|1"})
        Next
        ctl.MaxValue = max
        Dim bmp As New Bitmap(600, 300)
        Using g As Graphics = Graphics.FromImage(bmp)
            ctl.DisegnaGraph(g, Color.White, 600, 300)
        End Using
        Return bmp
    End Function

    Private Function Vuoto(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer) As Boolean
        Return bmp.GetPixel(x, y).ToArgb = Color.White.ToArgb
    End Function

    <Fact>
    Public Sub EachBinIsDrawnInItsSlotWithHeightScaledToMaxValue()
        ' Two bins: slots of (600 - 8) \ 2 = 296 px; 50 of 100 stands 100 px, 100 of 100 stands 200 px.
        Dim bmp As Bitmap = Disegna(New Single() {50, 100}, 100)
        Dim x0 As Integer = 4 + 289 \ 2, x1 As Integer = 4 + 296 + 289 \ 2
        Assert.False(Vuoto(bmp, x0, 270 - 98))
        Assert.True(Vuoto(bmp, x0, 270 - 125))
        Assert.False(Vuoto(bmp, x1, 270 - 198))
        Assert.True(Vuoto(bmp, x1, 270 - 225))
        ' The 7 px gap between the slots stays empty above the base line.
        Assert.True(Vuoto(bmp, 4 + 291, 200))
    End Sub

    <Fact>
    Public Sub ASingleBinFillsTheWholeWidthBetweenTheMargins()
        Dim bmp As Bitmap = Disegna(New Single() {100}, 100)
        Assert.False(Vuoto(bmp, 8, 150))
        Assert.False(Vuoto(bmp, 588, 150))
        Assert.True(Vuoto(bmp, 594, 150))
    End Sub

    <Fact>
    Public Sub AnEmptyBinDrawsNoBarAndAnEmptyListOnlyClears()
        Dim bmp As Bitmap = Disegna(New Single() {0, 100}, 100)
        Assert.True(Vuoto(bmp, 148, 200))
        Assert.False(Vuoto(bmp, 444, 200))
        bmp = Disegna(New Single() {}, 100)
        Assert.True(Vuoto(bmp, 300, 269) AndAlso Vuoto(bmp, 300, 5))
    End Sub
End Class
