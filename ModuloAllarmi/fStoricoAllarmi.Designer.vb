<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStoricoAllarmi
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
    'Non modificarla mai utilizzando l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStoricoAllarmi))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ApriToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.tbInizio = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.tbFine = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.cbIngr = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.cbAll = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bEsporta = New System.Windows.Forms.ToolStripButton()
        Me.cbEsporta = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.bStampa = New System.Windows.Forms.ToolStripButton()
        Me.dgwStorico = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoInizio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IDIng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoAcc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoFine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Codice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Note = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pdAll = New System.Windows.Forms.PrintDialog()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgwStorico, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ApriToolStripButton1, Me.ToolStripLabel1, Me.tbInizio, Me.ToolStripLabel2, Me.tbFine, Me.ToolStripLabel3, Me.cbIngr, Me.ToolStripLabel4, Me.cbAll, Me.ToolStripSeparator1, Me.bEsporta, Me.cbEsporta, Me.ToolStripSeparator2, Me.bStampa})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(926, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ApriToolStripButton1
        '
        Me.ApriToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ApriToolStripButton1.Image = CType(resources.GetObject("ApriToolStripButton1.Image"), System.Drawing.Image)
        Me.ApriToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ApriToolStripButton1.Name = "ApriToolStripButton1"
        Me.ApriToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ApriToolStripButton1.Text = "ToolStripButton1"
        Me.ApriToolStripButton1.ToolTipText = "Cerca"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripLabel1.Text = "  Inizio Ricerca:"
        '
        'tbInizio
        '
        Me.tbInizio.Name = "tbInizio"
        Me.tbInizio.Size = New System.Drawing.Size(100, 25)
        Me.tbInizio.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripLabel2.Text = "  Fine Ricerca:"
        '
        'tbFine
        '
        Me.tbFine.Name = "tbFine"
        Me.tbFine.Size = New System.Drawing.Size(100, 25)
        Me.tbFine.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(59, 22)
        Me.ToolStripLabel3.Text = "  Ingresso:"
        '
        'cbIngr
        '
        Me.cbIngr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIngr.Name = "cbIngr"
        Me.cbIngr.Size = New System.Drawing.Size(125, 25)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripLabel4.Text = "  Tipo Allarme:"
        '
        'cbAll
        '
        Me.cbAll.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAll.Name = "cbAll"
        Me.cbAll.Size = New System.Drawing.Size(75, 25)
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
        Me.bEsporta.ToolTipText = "Esporta Dati Nel Formato Specificato"
        '
        'cbEsporta
        '
        Me.cbEsporta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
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
        'dgwStorico
        '
        Me.dgwStorico.AllowUserToAddRows = False
        Me.dgwStorico.AllowUserToDeleteRows = False
        Me.dgwStorico.AllowUserToResizeRows = False
        Me.dgwStorico.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwStorico.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.tempoInizio, Me.IDIng, Me.Tipo, Me.tempoAcc, Me.tempoFine, Me.AccDA, Me.Codice, Me.Note})
        Me.dgwStorico.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgwStorico.Location = New System.Drawing.Point(0, 25)
        Me.dgwStorico.MultiSelect = False
        Me.dgwStorico.Name = "dgwStorico"
        Me.dgwStorico.ReadOnly = True
        Me.dgwStorico.RowHeadersVisible = False
        Me.dgwStorico.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwStorico.Size = New System.Drawing.Size(926, 397)
        Me.dgwStorico.TabIndex = 1
        '
        'ID
        '
        Me.ID.HeaderText = "ID All."
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 70
        '
        'tempoInizio
        '
        Me.tempoInizio.HeaderText = "Data/Ora Inizio"
        Me.tempoInizio.Name = "tempoInizio"
        Me.tempoInizio.ReadOnly = True
        Me.tempoInizio.Width = 120
        '
        'IDIng
        '
        Me.IDIng.HeaderText = "Ingresso"
        Me.IDIng.Name = "IDIng"
        Me.IDIng.ReadOnly = True
        Me.IDIng.Width = 150
        '
        'Tipo
        '
        Me.Tipo.HeaderText = "All."
        Me.Tipo.Name = "Tipo"
        Me.Tipo.ReadOnly = True
        Me.Tipo.Width = 50
        '
        'tempoAcc
        '
        Me.tempoAcc.HeaderText = "Data/Ora Accett."
        Me.tempoAcc.Name = "tempoAcc"
        Me.tempoAcc.ReadOnly = True
        Me.tempoAcc.Width = 120
        '
        'tempoFine
        '
        Me.tempoFine.HeaderText = "Data/Ora Fine"
        Me.tempoFine.Name = "tempoFine"
        Me.tempoFine.ReadOnly = True
        Me.tempoFine.Width = 120
        '
        'AccDA
        '
        Me.AccDA.HeaderText = "Accettato Da"
        Me.AccDA.Name = "AccDA"
        Me.AccDA.ReadOnly = True
        '
        'Codice
        '
        Me.Codice.HeaderText = "Codice"
        Me.Codice.Name = "Codice"
        Me.Codice.ReadOnly = True
        Me.Codice.Width = 80
        '
        'Note
        '
        Me.Note.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Note.HeaderText = "Note"
        Me.Note.Name = "Note"
        Me.Note.ReadOnly = True
        Me.Note.Width = 55
        '
        'pdAll
        '
        Me.pdAll.UseEXDialog = True
        '
        'fStoricoAllarmi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(926, 422)
        Me.Controls.Add(Me.dgwStorico)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fStoricoAllarmi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Storico Allarmi"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgwStorico, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ApriToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbInizio As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbFine As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents dgwStorico As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbIngr As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbAll As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents bEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents pdAll As System.Windows.Forms.PrintDialog
    Friend WithEvents cbEsporta As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoInizio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDIng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoAcc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoFine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AccDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Codice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Note As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
