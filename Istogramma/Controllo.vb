' Draws a bar histogram as a Windows Forms user control and can print or preview it. Callers fill
' BarList, set MaxValue and the optional titles, then call Disegna; a resize redraws it
' automatically. Disegna puts a fresh bitmap in the picture box and passes its Graphics to
' DisegnaGraph, which splits the width into equal slots and draws each bar through DisegnaSingolo.
' Print and PrintPreview share one PrintDocument, whose PrintPage handler copies the whole control
' into a bitmap. A failure in either returns False and leaves the exception text in ExMessage.
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic

''' <summary>
''' One bar: BarValue is scaled against the control's MaxValue to give its height, CapSup is drawn
''' above the bar and CapInf below the base line.
''' </summary>
<Serializable()> _
Public Class cIstoElement
    Public BarValue As Single
    Public CapInf As String
    Public CapSup As String
End Class


Partial Public Class IstCtl

    Dim mBarList As New List(Of cIstoElement)
    ''' <summary>
    ''' Slot and bar widths are recomputed on each DisegnaGraph call, so they only reflect the last
    ''' drawing.
    ''' </summary>
    Dim mBarInterval As Integer
    Dim mBarWidth As Integer
    ''' <summary>
    ''' Divisor for every bar height, so it must be nonzero before drawing; a bar whose value equals
    ''' it reaches the full drawable height of iHeight - 100.
    ''' </summary>
    Dim mMaxValue As Single
    Dim mTitle1 As String
    Dim mTitle2 As String

    ''' <summary>
    ''' Holds the full exception text of the last failed Print or PrintPreview; a later success does
    ''' not clear it.
    ''' </summary>
    Dim mExMessage As String


    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent è richiesta 

    End Sub

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property
    Public Property BarList() As List(Of cIstoElement)
        Get
            Return mBarList
        End Get
        Set(ByVal Value As List(Of cIstoElement))
            mBarList = Value
        End Set
    End Property
    Public Property MaxValue() As Single
        Get
            Return mMaxValue

        End Get
        Set(ByVal Value As Single)
            mMaxValue = Value
        End Set
    End Property
    Public Property Title1() As String
        Get
            Return mTitle1
        End Get
        Set(ByVal Value As String)
            mTitle1 = Value
        End Set
    End Property

    Public Property Title2() As String
        Get
            Return mTitle2
        End Get
        Set(ByVal Value As String)
            mTitle2 = Value
        End Set
    End Property

    Public Sub Disegna()
        Dim bmp As Bitmap

        bmp = New Bitmap(pbIsto.Width, pbIsto.Height)
        ' The old image is disposed only after the picture box holds the new one, so the box never
        ' shows a disposed image.
        Dim oldImage As Image = pbIsto.Image
        pbIsto.Image = bmp
        If oldImage IsNot Nothing Then oldImage.Dispose()
        Using g As Graphics = Graphics.FromImage(pbIsto.Image)
            DisegnaGraph(g, Me.BackColor, pbIsto.Width, pbIsto.Height)

        End Using

    End Sub


    Public Sub DisegnaGraph(ByVal g As Graphics, ByVal bc As Color, ByVal iWidth As Integer, ByVal iHeight As Integer)
        Dim stringFormat As StringFormat
        Dim rect As Rectangle
        Dim i As Integer
        g.Clear(bc)

        ' With no bars only the cleared background is drawn, and the titles are skipped too.
        If mBarList.Count = 0 Then Exit Sub

        ' A 4 px margin stays on each side, e.g. width 408 with 4 bars gives slots of 400 \ 4 =
        ' 100, bars 93 wide at x = 4, 104, 204, 304. Slots of 7 px or less give a bar width of
        ' zero or less, so only captions and base lines appear.
        mBarInterval = (iWidth - 8) \ mBarList.Count
        mBarWidth = mBarInterval - 7
        i = 0
        For Each bar As cIstoElement In mBarList
            ' Height example: iHeight 300, value 50, MaxValue 100 gives 200 * 0.5 = 100 px. The
            ' 100 px left over hold the titles above and the 30 px caption band below; values
            ' above MaxValue reach into the title area.
            DisegnaSingolo(g, i * mBarInterval + 4, CInt((iHeight - 100) * (bar.BarValue / mMaxValue)), mBarWidth, bar.CapSup, bar.CapInf, iHeight)
            i += 1
        Next

        ' The titles are drawn after the bars, so they paint over any bar that reaches the top
        ' band.
        If mTitle1 <> "" Then
            rect = New Rectangle(0, 5, iWidth, 20)
            stringFormat = New StringFormat

            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Center
            Using titleFont As New Font("Tahoma", 12, FontStyle.Bold), titleBrush As New SolidBrush(Color.Blue)
                g.DrawString(mTitle1, titleFont, titleBrush, rect, stringFormat)
            End Using
            stringFormat.Dispose()
        End If

        If mTitle2 <> "" Then
            rect = New Rectangle(0, 30, iWidth, 15)
            stringFormat = New StringFormat

            stringFormat.Alignment = StringAlignment.Center
            stringFormat.LineAlignment = StringAlignment.Center
            Using titleFont As New Font("Tahoma", 10), titleBrush As New SolidBrush(Color.Blue)
                g.DrawString(mTitle2, titleFont, titleBrush, rect, stringFormat)
            End Using
            stringFormat.Dispose()

        End If
    End Sub
    ' Draws one bar of height iH standing on the base line 30 px above the bottom, its value
    ' caption just above it and its interval caption below the base line.
    Private Sub DisegnaSingolo(ByVal g As Graphics, ByVal iX As Integer, ByVal iH As Integer, ByVal iW As Integer, ByVal sCapSup As String, ByVal sCapInf As String, ByVal iHeight As Integer)
        Dim iBase As Integer = iHeight - 30
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' Bars with zero or negative height are not filled, but their base line and both captions
        ' are still drawn.
        If iH > 0 AndAlso iW > 0 Then
            Using br As New LinearGradientBrush(New Rectangle(iX, iBase - iH, iW, iH), Color.LightSkyBlue, Color.RoyalBlue, LinearGradientMode.Horizontal)
                g.FillRectangle(br, iX, iBase - iH, iW, iH)
            End Using
            g.DrawRectangle(Pens.Navy, iX, iBase - iH, iW, iH)
        End If
        g.DrawLine(Pens.Black, iX - 3, iBase, iX + iW + 4, iBase)
        Using f As New Font("Tahoma", 7)
            g.DrawString(sCapSup, f, Brushes.Black, New RectangleF(iX - 3, iBase - iH - 16, iW + 7, 15), sf)
            g.DrawString(sCapInf, f, Brushes.Black, New RectangleF(iX - 3, iBase + 2, iW + 7, 26), sf)
        End Using
    End Sub

    Private Sub IstCtl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Disegna()
    End Sub

    Public Function Print() As Boolean
        Dim bRV As Boolean = True

        Try
            Dim ps As New Printing.PageSettings
            ps.Landscape = True

            ' New landscape settings are assigned on each call, so page changes from an earlier
            ' dialog are not kept.
            pDocIsto.DefaultPageSettings = ps
            pdIsto.Document = pDocIsto

            ' Printing happens only on OK; a cancelled dialog still returns True.
            If pdIsto.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Print document
                pDocIsto.Print()
            End If
        Catch ex As Exception
            bRV = False
            mExMessage = ex.ToString
        End Try

        Return bRV
    End Function

    Public Function PrintPreview() As Boolean
        Dim bRV As Boolean = True

        Try
            Dim ps As New Printing.PageSettings
            ps.Landscape = True


            pDocIsto.DefaultPageSettings = ps
            ppIsto.Document = pDocIsto

            ' The preview window fills the screen that contains point (0, 0).
            ppIsto.Bounds = Screen.GetBounds(New Point(0, 0))
            ppIsto.ShowDialog()
        Catch ex As Exception
            bRV = False
            mExMessage = ex.ToString
        End Try

        Return bRV
    End Function

    Private Sub pdocIsto_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pDocIsto.PrintPage
        ' The page shows the control as it is on screen, captured by DrawToBitmap rather than
        ' redrawn at printer resolution, placed at (50, 75) on a single page.
        Dim controlBMP As New Bitmap(MyBase.Size.Width, MyBase.Size.Height)
        Me.DrawToBitmap(controlBMP, MyBase.ClientRectangle)
        With e.Graphics
            .DrawImage(controlBMP, New Point(50, 75))
            e.HasMorePages = False
        End With
        controlBMP.Dispose()

    End Sub
End Class
