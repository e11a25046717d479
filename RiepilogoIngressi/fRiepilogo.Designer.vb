<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRiepilogo
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.dgwRiepilogo = New System.Windows.Forms.DataGridView
        Me.cmsIngresso = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tAggiorna = New System.Windows.Forms.Timer(Me.components)
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colValore = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUM = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colStato = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAllarme = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tsmImmagine = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmProcedura = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmVarie = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmWebCam1 = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmWebCam2 = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRealTime = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmStorico = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmDispositivo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAllarmi = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.dgwRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwRiepilogo
        Me.dgwRiepilogo.AllowUserToAddRows = False
        Me.dgwRiepilogo.AllowUserToDeleteRows = False
        Me.dgwRiepilogo.RowHeadersVisible = False
        Me.dgwRiepilogo.ReadOnly = True
        Me.dgwRiepilogo.MultiSelect = False
        Me.dgwRiepilogo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwRiepilogo.BackgroundColor = System.Drawing.Color.White
        Me.dgwRiepilogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgwRiepilogo.ContextMenuStrip = Me.cmsIngresso
        Me.dgwRiepilogo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.colDescrizione, Me.colValore, Me.colUM, Me.colStato, Me.colAllarme})
        Me.dgwRiepilogo.Name = "dgwRiepilogo"
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.Width = 80
        Me.colDescrizione.HeaderText = "Descrizione"
        Me.colDescrizione.Name = "colDescrizione"
        Me.colDescrizione.Width = 200
        Me.colValore.HeaderText = "Valore"
        Me.colValore.Name = "colValore"
        Me.colValore.Width = 90
        Me.colUM.HeaderText = "UM"
        Me.colUM.Name = "colUM"
        Me.colUM.Width = 60
        Me.colStato.HeaderText = "Stato"
        Me.colStato.Name = "colStato"
        Me.colStato.Width = 120
        Me.colAllarme.HeaderText = "Allarme"
        Me.colAllarme.Name = "colAllarme"
        Me.colAllarme.Width = 90
        'cmsIngresso
        Me.cmsIngresso.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmImmagine, Me.tsmProcedura, Me.tsmVarie, Me.tsmWebCam1, Me.tsmWebCam2, Me.tsmRealTime, Me.tsmStorico, Me.tsmDispositivo, Me.tsmAllarmi})
        Me.cmsIngresso.Name = "cmsIngresso"
        Me.tsmImmagine.Name = "tsmImmagine"
        Me.tsmImmagine.Text = "Immagine"
        Me.tsmProcedura.Name = "tsmProcedura"
        Me.tsmProcedura.Text = "Procedura"
        Me.tsmVarie.Name = "tsmVarie"
        Me.tsmVarie.Text = "Varie"
        Me.tsmWebCam1.Name = "tsmWebCam1"
        Me.tsmWebCam1.Text = "WebCam 1"
        Me.tsmWebCam2.Name = "tsmWebCam2"
        Me.tsmWebCam2.Text = "WebCam 2"
        Me.tsmRealTime.Name = "tsmRealTime"
        Me.tsmRealTime.Text = "Trend in tempo reale"
        Me.tsmStorico.Name = "tsmStorico"
        Me.tsmStorico.Text = "Storico"
        Me.tsmDispositivo.Name = "tsmDispositivo"
        Me.tsmDispositivo.Text = "Dispositivo"
        Me.tsmAllarmi.Name = "tsmAllarmi"
        Me.tsmAllarmi.Text = "Impostazioni allarmi"
        'tAggiorna
        Me.tAggiorna.Interval = 1000
        '
        'fRiepilogo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 400)
        Me.Controls.Add(Me.dgwRiepilogo)
        Me.Name = "fRiepilogo"
        Me.Text = "Riepilogo Ingressi"
        CType(Me.dgwRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents dgwRiepilogo As System.Windows.Forms.DataGridView
    Friend WithEvents cmsIngresso As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tAggiorna As System.Windows.Forms.Timer
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStato As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAllarme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tsmImmagine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmProcedura As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVarie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmWebCam1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmWebCam2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRealTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmStorico As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAllarmi As System.Windows.Forms.ToolStripMenuItem
End Class
