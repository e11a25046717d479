<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fBaseColl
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fBaseColl))
        Me.msConfCanali = New System.Windows.Forms.MenuStrip()
        Me.MyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuovoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModificaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopiaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalvaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ssConfCanali = New System.Windows.Forms.StatusStrip()
        Me.sl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsConfCanali = New System.Windows.Forms.ToolStrip()
        Me.NuovoToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.CopiaToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalvaToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.msConfCanali.SuspendLayout()
        Me.ssConfCanali.SuspendLayout()
        Me.tsConfCanali.SuspendLayout()
        Me.SuspendLayout()
        '
        'msConfCanali
        '
        Me.msConfCanali.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyToolStripMenuItem})
        Me.msConfCanali.Location = New System.Drawing.Point(0, 0)
        Me.msConfCanali.Name = "msConfCanali"
        Me.msConfCanali.Size = New System.Drawing.Size(671, 24)
        Me.msConfCanali.TabIndex = 0
        Me.msConfCanali.Text = "MenuStrip1"
        '
        'MyToolStripMenuItem
        '
        Me.MyToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripMenuItem, Me.ModificaToolStripMenuItem, Me.CopiaToolStripMenuItem, Me.EliminaToolStripMenuItem, Me.ToolStripSeparator1, Me.SalvaToolStripMenuItem, Me.ToolStripSeparator2, Me.EsciToolStripMenuItem})
        Me.MyToolStripMenuItem.Name = "MyToolStripMenuItem"
        Me.MyToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.MyToolStripMenuItem.Text = "Ingressi"
        '
        'NuovoToolStripMenuItem
        '
        Me.NuovoToolStripMenuItem.Name = "NuovoToolStripMenuItem"
        Me.NuovoToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.NuovoToolStripMenuItem.Text = "Nuovo"
        '
        'ModificaToolStripMenuItem
        '
        Me.ModificaToolStripMenuItem.Name = "ModificaToolStripMenuItem"
        Me.ModificaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ModificaToolStripMenuItem.Text = "Modifica"
        '
        'CopiaToolStripMenuItem
        '
        Me.CopiaToolStripMenuItem.Name = "CopiaToolStripMenuItem"
        Me.CopiaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CopiaToolStripMenuItem.Text = "Copia"
        '
        'EliminaToolStripMenuItem
        '
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        Me.EliminaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EliminaToolStripMenuItem.Text = "Elimina"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        '
        'SalvaToolStripMenuItem
        '
        Me.SalvaToolStripMenuItem.Name = "SalvaToolStripMenuItem"
        Me.SalvaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SalvaToolStripMenuItem.Text = "Salva"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(149, 6)
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EsciToolStripMenuItem.Text = "Esci"
        '
        'ssConfCanali
        '
        Me.ssConfCanali.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sl})
        Me.ssConfCanali.Location = New System.Drawing.Point(0, 386)
        Me.ssConfCanali.Name = "ssConfCanali"
        Me.ssConfCanali.Size = New System.Drawing.Size(671, 22)
        Me.ssConfCanali.TabIndex = 1
        Me.ssConfCanali.Text = "Pronto"
        '
        'sl
        '
        Me.sl.Name = "sl"
        Me.sl.Size = New System.Drawing.Size(39, 17)
        Me.sl.Text = "Pronto"
        '
        'tsConfCanali
        '
        Me.tsConfCanali.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripButton, Me.ToolStripButton1, Me.CopiaToolStripButton, Me.ToolStripButton2, Me.toolStripSeparator3, Me.SalvaToolStripButton})
        Me.tsConfCanali.Location = New System.Drawing.Point(0, 24)
        Me.tsConfCanali.Name = "tsConfCanali"
        Me.tsConfCanali.Size = New System.Drawing.Size(671, 25)
        Me.tsConfCanali.TabIndex = 2
        Me.tsConfCanali.Text = "ToolStrip1"
        '
        'NuovoToolStripButton
        '
        Me.NuovoToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NuovoToolStripButton.Image = CType(resources.GetObject("NuovoToolStripButton.Image"), System.Drawing.Image)
        Me.NuovoToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NuovoToolStripButton.Name = "NuovoToolStripButton"
        Me.NuovoToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.NuovoToolStripButton.Text = "&Nuovo"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        Me.ToolStripButton1.ToolTipText = "Modifica"
        '
        'CopiaToolStripButton
        '
        Me.CopiaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CopiaToolStripButton.Image = CType(resources.GetObject("CopiaToolStripButton.Image"), System.Drawing.Image)
        Me.CopiaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CopiaToolStripButton.Name = "CopiaToolStripButton"
        Me.CopiaToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.CopiaToolStripButton.Text = "&Copia"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.ToolTipText = "Elimina"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'SalvaToolStripButton
        '
        Me.SalvaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SalvaToolStripButton.Image = CType(resources.GetObject("SalvaToolStripButton.Image"), System.Drawing.Image)
        Me.SalvaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SalvaToolStripButton.Name = "SalvaToolStripButton"
        Me.SalvaToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SalvaToolStripButton.Text = "&Salva"
        '
        'fBaseColl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 408)
        Me.Controls.Add(Me.tsConfCanali)
        Me.Controls.Add(Me.ssConfCanali)
        Me.Controls.Add(Me.msConfCanali)
        Me.MainMenuStrip = Me.msConfCanali
        Me.Name = "fBaseColl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurazione Ingressi"
        Me.msConfCanali.ResumeLayout(False)
        Me.msConfCanali.PerformLayout()
        Me.ssConfCanali.ResumeLayout(False)
        Me.ssConfCanali.PerformLayout()
        Me.tsConfCanali.ResumeLayout(False)
        Me.tsConfCanali.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Protected WithEvents NuovoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ModificaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents NuovoToolStripButton As System.Windows.Forms.ToolStripButton
    Protected WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Protected WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Protected WithEvents SalvaToolStripButton As System.Windows.Forms.ToolStripButton
    Protected WithEvents msConfCanali As System.Windows.Forms.MenuStrip
    Protected WithEvents ssConfCanali As System.Windows.Forms.StatusStrip
    Protected WithEvents tsConfCanali As System.Windows.Forms.ToolStrip
    Protected WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents SalvaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents EsciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents sl As System.Windows.Forms.ToolStripStatusLabel
    Protected WithEvents CopiaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents CopiaToolStripButton As System.Windows.Forms.ToolStripButton

End Class
