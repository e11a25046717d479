<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fLog))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.bCerca = New System.Windows.Forms.ToolStripButton
        Me.l1 = New System.Windows.Forms.ToolStripLabel
        Me.tbInizio = New System.Windows.Forms.ToolStripTextBox
        Me.l2 = New System.Windows.Forms.ToolStripLabel
        Me.tbFine = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.bEsporta = New System.Windows.Forms.ToolStripButton
        Me.cbEsporta = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.bStampa = New System.Windows.Forms.ToolStripButton
        Me.dgwLog = New System.Windows.Forms.DataGridView
        Me.pdLog = New System.Windows.Forms.PrintDialog
        Me.Tempo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Messaggio = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgwLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bCerca, Me.l1, Me.tbInizio, Me.l2, Me.tbFine, Me.ToolStripSeparator1, Me.bEsporta, Me.cbEsporta, Me.ToolStripSeparator2, Me.bStampa})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(545, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bCerca
        '
        Me.bCerca.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCerca.Image = CType(resources.GetObject("bCerca.Image"), System.Drawing.Image)
        Me.bCerca.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCerca.Name = "bCerca"
        Me.bCerca.Size = New System.Drawing.Size(23, 22)
        Me.bCerca.Text = "ToolStripButton1"
        Me.bCerca.ToolTipText = "Cerca"
        '
        'l1
        '
        Me.l1.Name = "l1"
        Me.l1.Size = New System.Drawing.Size(80, 22)
        Me.l1.Text = "  Inizio Ricerca:"
        '
        'tbInizio
        '
        Me.tbInizio.Name = "tbInizio"
        Me.tbInizio.Size = New System.Drawing.Size(100, 25)
        Me.tbInizio.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'l2
        '
        Me.l2.Name = "l2"
        Me.l2.Size = New System.Drawing.Size(75, 22)
        Me.l2.Text = "  Fine Ricerca:"
        '
        'tbFine
        '
        Me.tbFine.Name = "tbFine"
        Me.tbFine.Size = New System.Drawing.Size(100, 25)
        Me.tbFine.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'bEsporta
        '
        Me.bEsporta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bEsporta.Image = CType(resources.GetObject("bEsporta.Image"), System.Drawing.Image)
        Me.bEsporta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bEsporta.Name = "bEsporta"
        Me.bEsporta.Size = New System.Drawing.Size(23, 22)
        Me.bEsporta.Text = "ToolStripButton1"
        Me.bEsporta.ToolTipText = "Esporta Dati"
        '
        'cbEsporta
        '
        Me.cbEsporta.Items.AddRange(New Object() {"Excel", "Word", "PDF", "RTF"})
        Me.cbEsporta.Name = "cbEsporta"
        Me.cbEsporta.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'bStampa
        '
        Me.bStampa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStampa.Image = CType(resources.GetObject("bStampa.Image"), System.Drawing.Image)
        Me.bStampa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStampa.Name = "bStampa"
        Me.bStampa.Size = New System.Drawing.Size(23, 22)
        Me.bStampa.Text = "ToolStripButton1"
        Me.bStampa.ToolTipText = "Stampa"
        '
        'dgwLog
        '
        Me.dgwLog.AllowUserToAddRows = False
        Me.dgwLog.AllowUserToDeleteRows = False
        Me.dgwLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwLog.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Tempo, Me.Messaggio})
        Me.dgwLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgwLog.Location = New System.Drawing.Point(0, 25)
        Me.dgwLog.Name = "dgwLog"
        Me.dgwLog.ReadOnly = True
        Me.dgwLog.RowHeadersVisible = False
        Me.dgwLog.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwLog.Size = New System.Drawing.Size(545, 296)
        Me.dgwLog.TabIndex = 1
        '
        'pdLog
        '
        Me.pdLog.UseEXDialog = True
        '
        'Tempo
        '
        Me.Tempo.HeaderText = "Data/Ora"
        Me.Tempo.Name = "Tempo"
        Me.Tempo.ReadOnly = True
        Me.Tempo.Width = 110
        '
        'Messaggio
        '
        Me.Messaggio.HeaderText = "Evento"
        Me.Messaggio.Name = "Messaggio"
        Me.Messaggio.ReadOnly = True
        Me.Messaggio.Width = 400
        '
        'fLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(545, 321)
        Me.Controls.Add(Me.dgwLog)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log Eventi"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgwLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents dgwLog As System.Windows.Forms.DataGridView
    Friend WithEvents bCerca As System.Windows.Forms.ToolStripButton
    Friend WithEvents l1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbInizio As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents l2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbFine As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents pdLog As System.Windows.Forms.PrintDialog
    Friend WithEvents cbEsporta As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Tempo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Messaggio As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
