<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSinottico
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
        Me.pPagina = New System.Windows.Forms.Panel
        Me.pbSfondo = New System.Windows.Forms.PictureBox
        Me.cmsIngresso = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmImmagine = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmProcedura = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmVarie = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmWebCam1 = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmWebCam2 = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRealTime = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmStorico = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmDispositivo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAllarmi = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsSfondo = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmEsporta = New System.Windows.Forms.ToolStripMenuItem
        Me.tAggiorna = New System.Windows.Forms.Timer(Me.components)
        Me.tip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.pbSfondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pPagina.SuspendLayout()
        Me.SuspendLayout()
        'pPagina
        Me.pPagina.AutoScroll = True
        Me.pPagina.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pPagina.Controls.Add(Me.pbSfondo)
        Me.pPagina.Name = "pPagina"
        'pbSfondo
        Me.pbSfondo.Location = New System.Drawing.Point(0, 0)
        Me.pbSfondo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbSfondo.MinimumSize = New System.Drawing.Size(200, 150)
        Me.pbSfondo.ContextMenuStrip = Me.cmsSfondo
        Me.pbSfondo.Name = "pbSfondo"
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
        'cmsSfondo
        Me.cmsSfondo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmEsporta})
        Me.cmsSfondo.Name = "cmsSfondo"
        Me.tsmEsporta.Name = "tsmEsporta"
        Me.tsmEsporta.Text = "Esporta immagine..."
        'tAggiorna
        Me.tAggiorna.Interval = 1000
        '
        'fSinottico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.pPagina)
        Me.Name = "fSinottico"
        Me.Text = "Sinottico"
        CType(Me.pbSfondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pPagina.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents pPagina As System.Windows.Forms.Panel
    Friend WithEvents pbSfondo As System.Windows.Forms.PictureBox
    Friend WithEvents cmsIngresso As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmImmagine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmProcedura As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVarie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmWebCam1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmWebCam2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRealTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmStorico As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAllarmi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsSfondo As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmEsporta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tAggiorna As System.Windows.Forms.Timer
    Friend WithEvents tip As System.Windows.Forms.ToolTip
End Class
