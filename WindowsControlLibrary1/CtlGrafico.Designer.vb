<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlGrafico
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlGrafico))
        Me.pbScala = New System.Windows.Forms.PictureBox()
        Me.pBHorizontal = New System.Windows.Forms.PictureBox()
        Me.pBVertical = New System.Windows.Forms.PictureBox()
        Me.panGraph = New System.Windows.Forms.PictureBox()
        Me.pdocGraph = New System.Drawing.Printing.PrintDocument()
        Me.pDiaGraph = New System.Windows.Forms.PrintDialog()
        Me.ppDiaGraph = New System.Windows.Forms.PrintPreviewDialog()
        Me.pCh1 = New System.Windows.Forms.Panel()
        Me.lUnitCh1 = New System.Windows.Forms.Label()
        Me.lNameCh1 = New System.Windows.Forms.Label()
        Me.lCh1 = New System.Windows.Forms.Label()
        Me.pCh2 = New System.Windows.Forms.Panel()
        Me.lUnitCh2 = New System.Windows.Forms.Label()
        Me.lNameCh2 = New System.Windows.Forms.Label()
        Me.lCh2 = New System.Windows.Forms.Label()
        Me.pCh3 = New System.Windows.Forms.Panel()
        Me.lUnitCh3 = New System.Windows.Forms.Label()
        Me.lNameCh3 = New System.Windows.Forms.Label()
        Me.lCh3 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lData = New System.Windows.Forms.Label()
        Me.lZoom = New System.Windows.Forms.Label()
        Me.lAll1 = New System.Windows.Forms.Label()
        Me.lAll2 = New System.Windows.Forms.Label()
        Me.lAll3 = New System.Windows.Forms.Label()
        Me.lAll4 = New System.Windows.Forms.Label()
        CType(Me.pbScala, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pBHorizontal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pBVertical, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.panGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pCh1.SuspendLayout()
        Me.pCh2.SuspendLayout()
        Me.pCh3.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbScala
        '
        Me.pbScala.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbScala.Location = New System.Drawing.Point(3, 0)
        Me.pbScala.Name = "pbScala"
        Me.pbScala.Size = New System.Drawing.Size(56, 560)
        Me.pbScala.TabIndex = 18
        Me.pbScala.TabStop = False
        '
        'pBHorizontal
        '
        Me.pBHorizontal.BackColor = System.Drawing.Color.White
        Me.pBHorizontal.Location = New System.Drawing.Point(161, 204)
        Me.pBHorizontal.Name = "pBHorizontal"
        Me.pBHorizontal.Size = New System.Drawing.Size(267, 8)
        Me.pBHorizontal.TabIndex = 16
        Me.pBHorizontal.TabStop = False
        '
        'pBVertical
        '
        Me.pBVertical.BackColor = System.Drawing.Color.White
        Me.pBVertical.Location = New System.Drawing.Point(143, 70)
        Me.pBVertical.Name = "pBVertical"
        Me.pBVertical.Size = New System.Drawing.Size(8, 232)
        Me.pBVertical.TabIndex = 15
        Me.pBVertical.TabStop = False
        '
        'panGraph
        '
        Me.panGraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panGraph.BackColor = System.Drawing.Color.Black
        Me.panGraph.Location = New System.Drawing.Point(65, 37)
        Me.panGraph.MaximumSize = New System.Drawing.Size(900, 500)
        Me.panGraph.Name = "panGraph"
        Me.panGraph.Size = New System.Drawing.Size(900, 500)
        Me.panGraph.TabIndex = 14
        Me.panGraph.TabStop = False
        '
        'pDiaGraph
        '
        Me.pDiaGraph.UseEXDialog = True
        '
        'ppDiaGraph
        '
        Me.ppDiaGraph.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ppDiaGraph.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ppDiaGraph.ClientSize = New System.Drawing.Size(400, 300)
        Me.ppDiaGraph.Enabled = True
        Me.ppDiaGraph.Icon = CType(resources.GetObject("ppDiaGraph.Icon"), System.Drawing.Icon)
        Me.ppDiaGraph.Name = "ppDiaGrapg"
        Me.ppDiaGraph.Visible = False
        '
        'pCh1
        '
        Me.pCh1.BackColor = System.Drawing.Color.Red
        Me.pCh1.Controls.Add(Me.lUnitCh1)
        Me.pCh1.Controls.Add(Me.lNameCh1)
        Me.pCh1.Controls.Add(Me.lCh1)
        Me.pCh1.Location = New System.Drawing.Point(65, 3)
        Me.pCh1.Name = "pCh1"
        Me.pCh1.Size = New System.Drawing.Size(300, 31)
        Me.pCh1.TabIndex = 21
        '
        'lUnitCh1
        '
        Me.lUnitCh1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lUnitCh1.BackColor = System.Drawing.Color.Transparent
        Me.lUnitCh1.Location = New System.Drawing.Point(200, 0)
        Me.lUnitCh1.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lUnitCh1.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lUnitCh1.Name = "lUnitCh1"
        Me.lUnitCh1.Size = New System.Drawing.Size(100, 31)
        Me.lUnitCh1.TabIndex = 2
        Me.lUnitCh1.Text = "Label3"
        Me.lUnitCh1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lNameCh1
        '
        Me.lNameCh1.Location = New System.Drawing.Point(0, 0)
        Me.lNameCh1.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lNameCh1.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lNameCh1.Name = "lNameCh1"
        Me.lNameCh1.Size = New System.Drawing.Size(100, 31)
        Me.lNameCh1.TabIndex = 1
        Me.lNameCh1.Text = "Frigorifero di prova"
        '
        'lCh1
        '
        Me.lCh1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lCh1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCh1.Location = New System.Drawing.Point(0, 0)
        Me.lCh1.Name = "lCh1"
        Me.lCh1.Size = New System.Drawing.Size(300, 31)
        Me.lCh1.TabIndex = 0
        Me.lCh1.Text = "0"
        Me.lCh1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pCh2
        '
        Me.pCh2.BackColor = System.Drawing.Color.Lime
        Me.pCh2.Controls.Add(Me.lUnitCh2)
        Me.pCh2.Controls.Add(Me.lNameCh2)
        Me.pCh2.Controls.Add(Me.lCh2)
        Me.pCh2.Location = New System.Drawing.Point(366, 3)
        Me.pCh2.Name = "pCh2"
        Me.pCh2.Size = New System.Drawing.Size(300, 31)
        Me.pCh2.TabIndex = 22
        '
        'lUnitCh2
        '
        Me.lUnitCh2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lUnitCh2.BackColor = System.Drawing.Color.Transparent
        Me.lUnitCh2.Location = New System.Drawing.Point(197, 0)
        Me.lUnitCh2.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lUnitCh2.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lUnitCh2.Name = "lUnitCh2"
        Me.lUnitCh2.Size = New System.Drawing.Size(100, 31)
        Me.lUnitCh2.TabIndex = 2
        Me.lUnitCh2.Text = "Label3"
        Me.lUnitCh2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lNameCh2
        '
        Me.lNameCh2.Location = New System.Drawing.Point(0, 0)
        Me.lNameCh2.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lNameCh2.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lNameCh2.Name = "lNameCh2"
        Me.lNameCh2.Size = New System.Drawing.Size(100, 31)
        Me.lNameCh2.TabIndex = 1
        Me.lNameCh2.Text = "Label2"
        '
        'lCh2
        '
        Me.lCh2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lCh2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCh2.Location = New System.Drawing.Point(0, 0)
        Me.lCh2.Name = "lCh2"
        Me.lCh2.Size = New System.Drawing.Size(300, 31)
        Me.lCh2.TabIndex = 0
        Me.lCh2.Text = "0"
        Me.lCh2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pCh3
        '
        Me.pCh3.BackColor = System.Drawing.Color.Yellow
        Me.pCh3.Controls.Add(Me.lUnitCh3)
        Me.pCh3.Controls.Add(Me.lNameCh3)
        Me.pCh3.Controls.Add(Me.lCh3)
        Me.pCh3.Location = New System.Drawing.Point(666, 3)
        Me.pCh3.Name = "pCh3"
        Me.pCh3.Size = New System.Drawing.Size(300, 31)
        Me.pCh3.TabIndex = 23
        '
        'lUnitCh3
        '
        Me.lUnitCh3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lUnitCh3.BackColor = System.Drawing.Color.Transparent
        Me.lUnitCh3.Location = New System.Drawing.Point(197, 0)
        Me.lUnitCh3.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lUnitCh3.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lUnitCh3.Name = "lUnitCh3"
        Me.lUnitCh3.Size = New System.Drawing.Size(100, 31)
        Me.lUnitCh3.TabIndex = 2
        Me.lUnitCh3.Text = "Label3"
        Me.lUnitCh3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lNameCh3
        '
        Me.lNameCh3.Location = New System.Drawing.Point(0, 0)
        Me.lNameCh3.MaximumSize = New System.Drawing.Size(100, 31)
        Me.lNameCh3.MinimumSize = New System.Drawing.Size(31, 31)
        Me.lNameCh3.Name = "lNameCh3"
        Me.lNameCh3.Size = New System.Drawing.Size(100, 31)
        Me.lNameCh3.TabIndex = 1
        Me.lNameCh3.Text = "Label2"
        '
        'lCh3
        '
        Me.lCh3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lCh3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCh3.Location = New System.Drawing.Point(0, 0)
        Me.lCh3.Name = "lCh3"
        Me.lCh3.Size = New System.Drawing.Size(300, 31)
        Me.lCh3.TabIndex = 0
        Me.lCh3.Text = "-14,792"
        Me.lCh3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'lData
        '
        Me.lData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lData.Location = New System.Drawing.Point(65, 538)
        Me.lData.MaximumSize = New System.Drawing.Size(450, 15)
        Me.lData.Name = "lData"
        Me.lData.Size = New System.Drawing.Size(450, 15)
        Me.lData.TabIndex = 24
        Me.lData.Text = "Data"
        Me.lData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lZoom
        '
        Me.lZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lZoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lZoom.Location = New System.Drawing.Point(515, 538)
        Me.lZoom.MaximumSize = New System.Drawing.Size(450, 15)
        Me.lZoom.Name = "lZoom"
        Me.lZoom.Size = New System.Drawing.Size(450, 15)
        Me.lZoom.TabIndex = 25
        Me.lZoom.Text = "Data"
        Me.lZoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lAll1
        '
        Me.lAll1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lAll1.BackColor = System.Drawing.Color.Red
        Me.lAll1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lAll1.Location = New System.Drawing.Point(65, 554)
        Me.lAll1.Name = "lAll1"
        Me.lAll1.Size = New System.Drawing.Size(225, 15)
        Me.lAll1.TabIndex = 26
        Me.lAll1.Text = "12,5 HH AAAAAAAA"
        Me.lAll1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lAll1.Visible = False
        '
        'lAll2
        '
        Me.lAll2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lAll2.BackColor = System.Drawing.Color.Lime
        Me.lAll2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lAll2.Location = New System.Drawing.Point(290, 554)
        Me.lAll2.Name = "lAll2"
        Me.lAll2.Size = New System.Drawing.Size(225, 15)
        Me.lAll2.TabIndex = 27
        Me.lAll2.Text = "12,5 HH AAAAAAAA"
        Me.lAll2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lAll2.Visible = False
        '
        'lAll3
        '
        Me.lAll3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lAll3.BackColor = System.Drawing.Color.Cyan
        Me.lAll3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lAll3.Location = New System.Drawing.Point(515, 554)
        Me.lAll3.Name = "lAll3"
        Me.lAll3.Size = New System.Drawing.Size(225, 15)
        Me.lAll3.TabIndex = 28
        Me.lAll3.Text = "12,5 HH AAAAAAAA"
        Me.lAll3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lAll3.Visible = False
        '
        'lAll4
        '
        Me.lAll4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lAll4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lAll4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lAll4.Location = New System.Drawing.Point(740, 554)
        Me.lAll4.Name = "lAll4"
        Me.lAll4.Size = New System.Drawing.Size(225, 15)
        Me.lAll4.TabIndex = 29
        Me.lAll4.Text = "12,5 HH AAAAAAAA"
        Me.lAll4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lAll4.Visible = False
        '
        'CtlGrafico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.lAll4)
        Me.Controls.Add(Me.lAll3)
        Me.Controls.Add(Me.lAll2)
        Me.Controls.Add(Me.lAll1)
        Me.Controls.Add(Me.lZoom)
        Me.Controls.Add(Me.lData)
        Me.Controls.Add(Me.pCh3)
        Me.Controls.Add(Me.pCh2)
        Me.Controls.Add(Me.pCh1)
        Me.Controls.Add(Me.pbScala)
        Me.Controls.Add(Me.pBHorizontal)
        Me.Controls.Add(Me.pBVertical)
        Me.Controls.Add(Me.panGraph)
        Me.MaximumSize = New System.Drawing.Size(968, 572)
        Me.MinimumSize = New System.Drawing.Size(500, 270)
        Me.Name = "CtlGrafico"
        Me.Size = New System.Drawing.Size(968, 572)
        CType(Me.pbScala, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pBHorizontal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pBVertical, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.panGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pCh1.ResumeLayout(False)
        Me.pCh2.ResumeLayout(False)
        Me.pCh3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbScala As System.Windows.Forms.PictureBox
    Friend WithEvents pBHorizontal As System.Windows.Forms.PictureBox
    Friend WithEvents pBVertical As System.Windows.Forms.PictureBox
    Friend WithEvents panGraph As System.Windows.Forms.PictureBox
    Friend WithEvents pdocGraph As System.Drawing.Printing.PrintDocument
    Friend WithEvents pDiaGraph As System.Windows.Forms.PrintDialog
    Friend WithEvents ppDiaGraph As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents pCh1 As System.Windows.Forms.Panel
    Friend WithEvents lCh1 As System.Windows.Forms.Label
    Friend WithEvents lUnitCh1 As System.Windows.Forms.Label
    Friend WithEvents lNameCh1 As System.Windows.Forms.Label
    Friend WithEvents pCh2 As System.Windows.Forms.Panel
    Friend WithEvents lUnitCh2 As System.Windows.Forms.Label
    Friend WithEvents lNameCh2 As System.Windows.Forms.Label
    Friend WithEvents lCh2 As System.Windows.Forms.Label
    Friend WithEvents pCh3 As System.Windows.Forms.Panel
    Friend WithEvents lUnitCh3 As System.Windows.Forms.Label
    Friend WithEvents lNameCh3 As System.Windows.Forms.Label
    Friend WithEvents lCh3 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lData As System.Windows.Forms.Label
    Friend WithEvents lZoom As System.Windows.Forms.Label
    Friend WithEvents lAll1 As System.Windows.Forms.Label
    Friend WithEvents lAll2 As System.Windows.Forms.Label
    Friend WithEvents lAll3 As System.Windows.Forms.Label
    Friend WithEvents lAll4 As System.Windows.Forms.Label

End Class
