<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStoricoAna
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStoricoAna))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.cbPagina = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.bEsporta = New System.Windows.Forms.ToolStripButton
        Me.bEsportaTutto = New System.Windows.Forms.ToolStripButton
        Me.cbExp = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.bStampa = New System.Windows.Forms.ToolStripButton
        Me.bAnteprima = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.bZoomIn = New System.Windows.Forms.ToolStripButton
        Me.bZoomOut = New System.Windows.Forms.ToolStripButton
        Me.bZoomDefault = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.bIndietro = New System.Windows.Forms.ToolStripButton
        Me.bAvanti = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.bIntervallo = New System.Windows.Forms.ToolStripButton
        Me.bScala = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.lSfondo = New System.Windows.Forms.ToolStripLabel
        Me.cbSfondo = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.bArchivio = New System.Windows.Forms.ToolStripButton
        Me.sfdGraph = New System.Windows.Forms.SaveFileDialog
        Me.clbTrend = New System.Windows.Forms.CheckedListBox
        Me.MyGraph = New WindowsControlLibrary1.CtlGrafico
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cbPagina, Me.ToolStripSeparator4, Me.bEsporta, Me.bEsportaTutto, Me.cbExp, Me.ToolStripSeparator1, Me.bStampa, Me.bAnteprima, Me.ToolStripSeparator2, Me.bZoomIn, Me.bZoomOut, Me.bZoomDefault, Me.ToolStripSeparator3, Me.bIndietro, Me.bAvanti, Me.ToolStripSeparator5, Me.bIntervallo, Me.bScala, Me.ToolStripSeparator6, Me.lSfondo, Me.cbSfondo, Me.ToolStripSeparator7, Me.bArchivio})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(970, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(43, 22)
        Me.ToolStripLabel1.Text = "Pagina:"
        '
        'cbPagina
        '
        Me.cbPagina.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPagina.Name = "cbPagina"
        Me.cbPagina.Size = New System.Drawing.Size(150, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'bEsporta
        '
        Me.bEsporta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bEsporta.Image = CType(resources.GetObject("bEsporta.Image"), System.Drawing.Image)
        Me.bEsporta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bEsporta.Name = "bEsporta"
        Me.bEsporta.Size = New System.Drawing.Size(23, 22)
        Me.bEsporta.Text = "ToolStripButton1"
        Me.bEsporta.ToolTipText = "Esporta Dati Visualizzati"
        '
        'bEsportaTutto
        '
        Me.bEsportaTutto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bEsportaTutto.Image = CType(resources.GetObject("bEsportaTutto.Image"), System.Drawing.Image)
        Me.bEsportaTutto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bEsportaTutto.Name = "bEsportaTutto"
        Me.bEsportaTutto.Size = New System.Drawing.Size(23, 22)
        Me.bEsportaTutto.Text = "ToolStripButton2"
        Me.bEsportaTutto.ToolTipText = "Esporta Tutti i Dati"
        '
        'cbExp
        '
        Me.cbExp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbExp.Items.AddRange(New Object() {"Excel", "Word", "PDF", "RTF"})
        Me.cbExp.Name = "cbExp"
        Me.cbExp.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'bStampa
        '
        Me.bStampa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStampa.Image = CType(resources.GetObject("bStampa.Image"), System.Drawing.Image)
        Me.bStampa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStampa.Name = "bStampa"
        Me.bStampa.Size = New System.Drawing.Size(23, 22)
        Me.bStampa.ToolTipText = "Stampa"
        '
        'bAnteprima
        '
        Me.bAnteprima.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bAnteprima.Image = CType(resources.GetObject("bAnteprima.Image"), System.Drawing.Image)
        Me.bAnteprima.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bAnteprima.Name = "bAnteprima"
        Me.bAnteprima.Size = New System.Drawing.Size(23, 22)
        Me.bAnteprima.Text = "ToolStripButton4"
        Me.bAnteprima.ToolTipText = "Anteprima Di Stampa"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'bZoomIn
        '
        Me.bZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bZoomIn.Image = CType(resources.GetObject("bZoomIn.Image"), System.Drawing.Image)
        Me.bZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bZoomIn.Name = "bZoomIn"
        Me.bZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.bZoomIn.Text = "ToolStripButton5"
        Me.bZoomIn.ToolTipText = "Zoom In"
        '
        'bZoomOut
        '
        Me.bZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bZoomOut.Image = CType(resources.GetObject("bZoomOut.Image"), System.Drawing.Image)
        Me.bZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bZoomOut.Name = "bZoomOut"
        Me.bZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.bZoomOut.Text = "ToolStripButton6"
        Me.bZoomOut.ToolTipText = "Zoom Out"
        '
        'bZoomDefault
        '
        Me.bZoomDefault.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bZoomDefault.Image = CType(resources.GetObject("bZoomDefault.Image"), System.Drawing.Image)
        Me.bZoomDefault.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bZoomDefault.Name = "bZoomDefault"
        Me.bZoomDefault.Size = New System.Drawing.Size(23, 22)
        Me.bZoomDefault.Text = "ToolStripButton1"
        Me.bZoomDefault.ToolTipText = "Zoom Predefinito"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'bIndietro
        '
        Me.bIndietro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bIndietro.Image = CType(resources.GetObject("bIndietro.Image"), System.Drawing.Image)
        Me.bIndietro.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bIndietro.Name = "bIndietro"
        Me.bIndietro.Size = New System.Drawing.Size(23, 22)
        Me.bIndietro.Text = "ToolStripButton7"
        Me.bIndietro.ToolTipText = "Indietro"
        '
        'bAvanti
        '
        Me.bAvanti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bAvanti.Image = CType(resources.GetObject("bAvanti.Image"), System.Drawing.Image)
        Me.bAvanti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bAvanti.Name = "bAvanti"
        Me.bAvanti.Size = New System.Drawing.Size(23, 22)
        Me.bAvanti.Text = "ToolStripButton8"
        Me.bAvanti.ToolTipText = "Avanti"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'bIntervallo
        '
        Me.bIntervallo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bIntervallo.Image = CType(resources.GetObject("bIntervallo.Image"), System.Drawing.Image)
        Me.bIntervallo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bIntervallo.Name = "bIntervallo"
        Me.bIntervallo.Size = New System.Drawing.Size(23, 22)
        Me.bIntervallo.Text = "ToolStripButton1"
        Me.bIntervallo.ToolTipText = "Imposta Intervallo Di Tempo"
        '
        'bScala
        '
        Me.bScala.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bScala.Image = CType(resources.GetObject("bScala.Image"), System.Drawing.Image)
        Me.bScala.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bScala.Name = "bScala"
        Me.bScala.Size = New System.Drawing.Size(23, 22)
        Me.bScala.Text = "ToolStripButton2"
        Me.bScala.ToolTipText = "Imposta Scala Di Valori"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'lSfondo
        '
        Me.lSfondo.Name = "lSfondo"
        Me.lSfondo.Size = New System.Drawing.Size(45, 22)
        Me.lSfondo.Text = "Sfondo:"
        '
        'cbSfondo
        '
        Me.cbSfondo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSfondo.Items.AddRange(New Object() {"Nero", "Bianco"})
        Me.cbSfondo.Name = "cbSfondo"
        Me.cbSfondo.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'bArchivio
        '
        Me.bArchivio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bArchivio.Image = CType(resources.GetObject("bArchivio.Image"), System.Drawing.Image)
        Me.bArchivio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bArchivio.Name = "bArchivio"
        Me.bArchivio.Size = New System.Drawing.Size(23, 22)
        Me.bArchivio.Text = "ToolStripButton1"
        Me.bArchivio.ToolTipText = "Imposta Archivio"
        '
        'clbTrend
        '
        Me.clbTrend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbTrend.CheckOnClick = True
        Me.clbTrend.ColumnWidth = 180
        Me.clbTrend.FormattingEnabled = True
        Me.clbTrend.Location = New System.Drawing.Point(0, 598)
        Me.clbTrend.MultiColumn = True
        Me.clbTrend.Name = "clbTrend"
        Me.clbTrend.Size = New System.Drawing.Size(970, 19)
        Me.clbTrend.TabIndex = 5
        '
        'MyGraph
        '
        Me.MyGraph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyGraph.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MyGraph.ConnectionString = Nothing
        Me.MyGraph.Location = New System.Drawing.Point(0, 25)
        Me.MyGraph.MaximumSize = New System.Drawing.Size(968, 572)
        Me.MyGraph.MinimumSize = New System.Drawing.Size(500, 270)
        Me.MyGraph.MyBackColor = System.Drawing.Color.Black
        Me.MyGraph.Name = "MyGraph"
        Me.MyGraph.NumAllarmi = 0
        Me.MyGraph.NumCanali = 0
        Me.MyGraph.ReportEtichette = False
        Me.MyGraph.ScalaEtichette = False
        Me.MyGraph.ScaleBottom = -50
        Me.MyGraph.ScaleFactor = 4
        Me.MyGraph.ScaleTop = 100
        Me.MyGraph.Size = New System.Drawing.Size(968, 572)
        Me.MyGraph.TabIndex = 6
        Me.MyGraph.TipoCerca = WindowsControlLibrary1.CtlState.TIPO_CERCA.TC_IDCAN
        Me.MyGraph.TitoloStampa = Nothing
        Me.MyGraph.ValoriEtichette = False
        '
        'fStoricoAna
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(970, 617)
        Me.Controls.Add(Me.MyGraph)
        Me.Controls.Add(Me.clbTrend)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fStoricoAna"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Storico Ingressi"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents sfdGraph As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbPagina As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents bEsportaTutto As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents bAnteprima As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents bZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bIndietro As System.Windows.Forms.ToolStripButton
    Friend WithEvents bAvanti As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bIntervallo As System.Windows.Forms.ToolStripButton
    Friend WithEvents bScala As System.Windows.Forms.ToolStripButton
    Friend WithEvents clbTrend As System.Windows.Forms.CheckedListBox
    Friend WithEvents MyGraph As WindowsControlLibrary1.CtlGrafico
    Friend WithEvents cbExp As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents bZoomDefault As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lSfondo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbSfondo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bArchivio As System.Windows.Forms.ToolStripButton

End Class
