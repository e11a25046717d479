<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fUtenti
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fUtenti))
        Me.cbGestioneUtenti = New System.Windows.Forms.CheckBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.UtentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NuovoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModificaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EliminaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SalvaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NuovoToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ModificaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.EliminaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SalvaToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.slUtenti = New System.Windows.Forms.ToolStripStatusLabel
        Me.MyTab = New System.Windows.Forms.TabControl
        Me.gbUtenti = New System.Windows.Forms.TabPage
        Me.nudPassLen = New System.Windows.Forms.NumericUpDown
        Me.lLenPass = New System.Windows.Forms.Label
        Me.cbCritPass = New System.Windows.Forms.CheckBox
        Me.cbVis = New System.Windows.Forms.CheckBox
        Me.nudAutoLogout = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbAutoLogout = New System.Windows.Forms.CheckBox
        Me.dgwUtenti = New System.Windows.Forms.DataGridView
        Me.Nome = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Livello = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Abilitato = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.IntervalloScadenza = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Modifica1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ProssimaScadenza = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.gbGruppi = New System.Windows.Forms.TabPage
        Me.lbGruppi = New System.Windows.Forms.ListBox
        Me.cbGestioneGruppi = New System.Windows.Forms.CheckBox
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MyTab.SuspendLayout()
        Me.gbUtenti.SuspendLayout()
        CType(Me.nudPassLen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAutoLogout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwUtenti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGruppi.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbGestioneUtenti
        '
        Me.cbGestioneUtenti.AutoSize = True
        Me.cbGestioneUtenti.Location = New System.Drawing.Point(12, 59)
        Me.cbGestioneUtenti.Name = "cbGestioneUtenti"
        Me.cbGestioneUtenti.Size = New System.Drawing.Size(130, 17)
        Me.cbGestioneUtenti.TabIndex = 0
        Me.cbGestioneUtenti.Text = "Abilita Gestione Utenti"
        Me.cbGestioneUtenti.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UtentiToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(622, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'UtentiToolStripMenuItem
        '
        Me.UtentiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripMenuItem, Me.ModificaToolStripMenuItem, Me.EliminaToolStripMenuItem, Me.ToolStripSeparator1, Me.SalvaToolStripMenuItem, Me.ToolStripSeparator2, Me.EsciToolStripMenuItem})
        Me.UtentiToolStripMenuItem.Name = "UtentiToolStripMenuItem"
        Me.UtentiToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.UtentiToolStripMenuItem.Text = "Azioni"
        '
        'NuovoToolStripMenuItem
        '
        Me.NuovoToolStripMenuItem.Name = "NuovoToolStripMenuItem"
        Me.NuovoToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.NuovoToolStripMenuItem.Text = "Nuovo"
        '
        'ModificaToolStripMenuItem
        '
        Me.ModificaToolStripMenuItem.Name = "ModificaToolStripMenuItem"
        Me.ModificaToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.ModificaToolStripMenuItem.Text = "Modifica"
        '
        'EliminaToolStripMenuItem
        '
        Me.EliminaToolStripMenuItem.Name = "EliminaToolStripMenuItem"
        Me.EliminaToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.EliminaToolStripMenuItem.Text = "Elimina"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(121, 6)
        '
        'SalvaToolStripMenuItem
        '
        Me.SalvaToolStripMenuItem.Name = "SalvaToolStripMenuItem"
        Me.SalvaToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.SalvaToolStripMenuItem.Text = "Salva"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(121, 6)
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.EsciToolStripMenuItem.Text = "Esci"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuovoToolStripButton, Me.ModificaToolStripButton, Me.EliminaToolStripButton, Me.toolStripSeparator, Me.SalvaToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(622, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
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
        'ModificaToolStripButton
        '
        Me.ModificaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ModificaToolStripButton.Image = CType(resources.GetObject("ModificaToolStripButton.Image"), System.Drawing.Image)
        Me.ModificaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ModificaToolStripButton.Name = "ModificaToolStripButton"
        Me.ModificaToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.ModificaToolStripButton.Text = "Modifica"
        '
        'EliminaToolStripButton
        '
        Me.EliminaToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.EliminaToolStripButton.Image = CType(resources.GetObject("EliminaToolStripButton.Image"), System.Drawing.Image)
        Me.EliminaToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.EliminaToolStripButton.Name = "EliminaToolStripButton"
        Me.EliminaToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.EliminaToolStripButton.Text = "Elimina"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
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
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slUtenti})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 389)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(622, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'slUtenti
        '
        Me.slUtenti.Name = "slUtenti"
        Me.slUtenti.Size = New System.Drawing.Size(39, 17)
        Me.slUtenti.Text = "Pronto"
        '
        'MyTab
        '
        Me.MyTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyTab.Controls.Add(Me.gbUtenti)
        Me.MyTab.Controls.Add(Me.gbGruppi)
        Me.MyTab.Location = New System.Drawing.Point(13, 83)
        Me.MyTab.Name = "MyTab"
        Me.MyTab.SelectedIndex = 0
        Me.MyTab.Size = New System.Drawing.Size(597, 298)
        Me.MyTab.TabIndex = 5
        '
        'gbUtenti
        '
        Me.gbUtenti.Controls.Add(Me.nudPassLen)
        Me.gbUtenti.Controls.Add(Me.lLenPass)
        Me.gbUtenti.Controls.Add(Me.cbCritPass)
        Me.gbUtenti.Controls.Add(Me.cbVis)
        Me.gbUtenti.Controls.Add(Me.nudAutoLogout)
        Me.gbUtenti.Controls.Add(Me.Label1)
        Me.gbUtenti.Controls.Add(Me.cbAutoLogout)
        Me.gbUtenti.Controls.Add(Me.dgwUtenti)
        Me.gbUtenti.Location = New System.Drawing.Point(4, 22)
        Me.gbUtenti.Name = "gbUtenti"
        Me.gbUtenti.Padding = New System.Windows.Forms.Padding(3)
        Me.gbUtenti.Size = New System.Drawing.Size(589, 272)
        Me.gbUtenti.TabIndex = 0
        Me.gbUtenti.Text = "Utenti"
        Me.gbUtenti.UseVisualStyleBackColor = True
        '
        'nudPassLen
        '
        Me.nudPassLen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nudPassLen.Location = New System.Drawing.Point(438, 247)
        Me.nudPassLen.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudPassLen.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPassLen.Name = "nudPassLen"
        Me.nudPassLen.Size = New System.Drawing.Size(45, 20)
        Me.nudPassLen.TabIndex = 7
        Me.nudPassLen.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lLenPass
        '
        Me.lLenPass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lLenPass.Location = New System.Drawing.Point(285, 249)
        Me.lLenPass.Name = "lLenPass"
        Me.lLenPass.Size = New System.Drawing.Size(147, 13)
        Me.lLenPass.TabIndex = 10
        Me.lLenPass.Text = "Lunghezza Minima Password:"
        Me.lLenPass.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbCritPass
        '
        Me.cbCritPass.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbCritPass.AutoSize = True
        Me.cbCritPass.Location = New System.Drawing.Point(3, 248)
        Me.cbCritPass.Name = "cbCritPass"
        Me.cbCritPass.Size = New System.Drawing.Size(138, 17)
        Me.cbCritPass.TabIndex = 6
        Me.cbCritPass.Text = "Abilita Criterio Password"
        Me.cbCritPass.UseVisualStyleBackColor = True
        '
        'cbVis
        '
        Me.cbVis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbVis.AutoSize = True
        Me.cbVis.Location = New System.Drawing.Point(3, 225)
        Me.cbVis.Name = "cbVis"
        Me.cbVis.Size = New System.Drawing.Size(277, 17)
        Me.cbVis.TabIndex = 5
        Me.cbVis.Text = "Abilita Visualizzazione Personalizzata per Ogni Utente"
        Me.cbVis.UseVisualStyleBackColor = True
        '
        'nudAutoLogout
        '
        Me.nudAutoLogout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nudAutoLogout.Location = New System.Drawing.Point(438, 201)
        Me.nudAutoLogout.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nudAutoLogout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudAutoLogout.Name = "nudAutoLogout"
        Me.nudAutoLogout.Size = New System.Drawing.Size(60, 20)
        Me.nudAutoLogout.TabIndex = 4
        Me.nudAutoLogout.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(199, 203)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Tempo di Inattività per Logout Automatico (Min):"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbAutoLogout
        '
        Me.cbAutoLogout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAutoLogout.AutoSize = True
        Me.cbAutoLogout.Location = New System.Drawing.Point(3, 202)
        Me.cbAutoLogout.Name = "cbAutoLogout"
        Me.cbAutoLogout.Size = New System.Drawing.Size(146, 17)
        Me.cbAutoLogout.TabIndex = 3
        Me.cbAutoLogout.Text = "Abilita Logout Automatico"
        Me.cbAutoLogout.UseVisualStyleBackColor = True
        '
        'dgwUtenti
        '
        Me.dgwUtenti.AllowUserToAddRows = False
        Me.dgwUtenti.AllowUserToDeleteRows = False
        Me.dgwUtenti.AllowUserToResizeRows = False
        Me.dgwUtenti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgwUtenti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwUtenti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nome, Me.Livello, Me.Abilitato, Me.IntervalloScadenza, Me.Modifica1, Me.ProssimaScadenza})
        Me.dgwUtenti.Location = New System.Drawing.Point(3, 6)
        Me.dgwUtenti.MultiSelect = False
        Me.dgwUtenti.Name = "dgwUtenti"
        Me.dgwUtenti.ReadOnly = True
        Me.dgwUtenti.RowHeadersVisible = False
        Me.dgwUtenti.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwUtenti.Size = New System.Drawing.Size(583, 190)
        Me.dgwUtenti.TabIndex = 2
        '
        'Nome
        '
        Me.Nome.HeaderText = "Nome"
        Me.Nome.Name = "Nome"
        Me.Nome.ReadOnly = True
        Me.Nome.Width = 200
        '
        'Livello
        '
        Me.Livello.HeaderText = "Livello"
        Me.Livello.Name = "Livello"
        Me.Livello.ReadOnly = True
        '
        'Abilitato
        '
        Me.Abilitato.HeaderText = "Abilitato"
        Me.Abilitato.Name = "Abilitato"
        Me.Abilitato.ReadOnly = True
        Me.Abilitato.Width = 60
        '
        'IntervalloScadenza
        '
        Me.IntervalloScadenza.HeaderText = "Intervallo Scadenza"
        Me.IntervalloScadenza.Name = "IntervalloScadenza"
        Me.IntervalloScadenza.ReadOnly = True
        Me.IntervalloScadenza.Width = 130
        '
        'Modifica1
        '
        Me.Modifica1.HeaderText = "Mod. Pass. 1° Login"
        Me.Modifica1.Name = "Modifica1"
        Me.Modifica1.ReadOnly = True
        Me.Modifica1.Width = 130
        '
        'ProssimaScadenza
        '
        Me.ProssimaScadenza.HeaderText = "Prossima Scadenza"
        Me.ProssimaScadenza.Name = "ProssimaScadenza"
        Me.ProssimaScadenza.ReadOnly = True
        Me.ProssimaScadenza.Width = 130
        '
        'gbGruppi
        '
        Me.gbGruppi.Controls.Add(Me.lbGruppi)
        Me.gbGruppi.Location = New System.Drawing.Point(4, 22)
        Me.gbGruppi.Name = "gbGruppi"
        Me.gbGruppi.Padding = New System.Windows.Forms.Padding(3)
        Me.gbGruppi.Size = New System.Drawing.Size(589, 272)
        Me.gbGruppi.TabIndex = 1
        Me.gbGruppi.Text = "Gruppi"
        Me.gbGruppi.UseVisualStyleBackColor = True
        '
        'lbGruppi
        '
        Me.lbGruppi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbGruppi.FormattingEnabled = True
        Me.lbGruppi.Location = New System.Drawing.Point(6, 4)
        Me.lbGruppi.Name = "lbGruppi"
        Me.lbGruppi.Size = New System.Drawing.Size(258, 264)
        Me.lbGruppi.TabIndex = 0
        '
        'cbGestioneGruppi
        '
        Me.cbGestioneGruppi.AutoSize = True
        Me.cbGestioneGruppi.Location = New System.Drawing.Point(210, 59)
        Me.cbGestioneGruppi.Name = "cbGestioneGruppi"
        Me.cbGestioneGruppi.Size = New System.Drawing.Size(133, 17)
        Me.cbGestioneGruppi.TabIndex = 1
        Me.cbGestioneGruppi.Text = "Abilita Gestione Gruppi"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)
        Me.cbGestioneGruppi.UseVisualStyleBackColor = True
        '
        'fUtenti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 411)
        Me.Controls.Add(Me.cbGestioneGruppi)
        Me.Controls.Add(Me.MyTab)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.cbGestioneUtenti)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fUtenti"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurazione Utenti"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MyTab.ResumeLayout(False)
        Me.gbUtenti.ResumeLayout(False)
        Me.gbUtenti.PerformLayout()
        CType(Me.nudPassLen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAutoLogout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwUtenti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGruppi.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbGestioneUtenti As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents slUtenti As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents UtentiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NuovoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModificaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalvaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NuovoToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ModificaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EliminaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalvaToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MyTab As System.Windows.Forms.TabControl
    Friend WithEvents gbUtenti As System.Windows.Forms.TabPage
    Friend WithEvents nudAutoLogout As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbAutoLogout As System.Windows.Forms.CheckBox
    Friend WithEvents dgwUtenti As System.Windows.Forms.DataGridView
    Friend WithEvents gbGruppi As System.Windows.Forms.TabPage
    Friend WithEvents lbGruppi As System.Windows.Forms.ListBox
    Friend WithEvents cbGestioneGruppi As System.Windows.Forms.CheckBox
    Friend WithEvents cbVis As System.Windows.Forms.CheckBox
    Friend WithEvents Nome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Livello As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Abilitato As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IntervalloScadenza As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Modifica1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ProssimaScadenza As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lLenPass As System.Windows.Forms.Label
    Friend WithEvents cbCritPass As System.Windows.Forms.CheckBox
    Friend WithEvents nudPassLen As System.Windows.Forms.NumericUpDown
End Class
