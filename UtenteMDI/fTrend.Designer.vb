<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fTrend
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fTrend))
        Me.MyGraph = New WindowsControlLibrary1.CtlGrafico()
        Me.CNetHelpProvider = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'MyGraph
        '
        Me.MyGraph.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MyGraph.ConnectionString = Nothing
        Me.MyGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CNetHelpProvider.SetHelpKeyword(Me.MyGraph, "fTrend.htm#fTrend_CtlGrafico")
        Me.CNetHelpProvider.SetHelpNavigator(Me.MyGraph, System.Windows.Forms.HelpNavigator.Topic)
        Me.MyGraph.Location = New System.Drawing.Point(0, 0)
        Me.MyGraph.MaximumSize = New System.Drawing.Size(968, 570)
        Me.MyGraph.MinimumSize = New System.Drawing.Size(500, 270)
        Me.MyGraph.Name = "MyGraph"
        Me.MyGraph.NumAllarmi = 0
        Me.MyGraph.NumCanali = 0
        Me.MyGraph.ReportEtichette = False
        Me.MyGraph.ScalaEtichette = False
        Me.MyGraph.ScaleBottom = -50
        Me.MyGraph.ScaleFactor = 6
        Me.MyGraph.ScaleTop = 100
        Me.CNetHelpProvider.SetShowHelp(Me.MyGraph, True)
        Me.MyGraph.Size = New System.Drawing.Size(500, 270)
        Me.MyGraph.TabIndex = 0
        Me.MyGraph.TipoCerca = WindowsControlLibrary1.CtlState.TIPO_CERCA.TC_IDCAN
        Me.MyGraph.TitoloStampa = Nothing
        Me.MyGraph.ValoriEtichette = False
        '
        'CNetHelpProvider
        '
        Me.CNetHelpProvider.HelpNamespace = "UtenteMDI.chm"
        '
        'fTrend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(500, 270)
        Me.Controls.Add(Me.MyGraph)
        Me.CNetHelpProvider.SetHelpKeyword(Me, "fTrend.htm")
        Me.CNetHelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fTrend"
        Me.CNetHelpProvider.SetShowHelp(Me, True)
        Me.Text = "Trend - Pagina 1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyGraph As WindowsControlLibrary1.CtlGrafico
    Friend WithEvents CNetHelpProvider As System.Windows.Forms.HelpProvider
End Class
