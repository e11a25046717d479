<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAllarmiAttivi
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAllarmiAttivi))
        Me.dgwAttivi = New System.Windows.Forms.DataGridView()
        Me.bAccetta = New System.Windows.Forms.Button()
        Me.bEsci = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.bAnnullaSel = New System.Windows.Forms.Button()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoInizio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IDIng = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoAcc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tempoFine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AccDA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Note = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgwAttivi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgwAttivi
        '
        Me.dgwAttivi.AllowUserToAddRows = False
        Me.dgwAttivi.AllowUserToDeleteRows = False
        Me.dgwAttivi.AllowUserToResizeRows = False
        Me.dgwAttivi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgwAttivi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwAttivi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.tempoInizio, Me.IDIng, Me.Tipo, Me.tempoAcc, Me.tempoFine, Me.AccDA, Me.Note})
        Me.dgwAttivi.Location = New System.Drawing.Point(0, 0)
        Me.dgwAttivi.Name = "dgwAttivi"
        Me.dgwAttivi.ReadOnly = True
        Me.dgwAttivi.RowHeadersVisible = False
        Me.dgwAttivi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwAttivi.Size = New System.Drawing.Size(755, 190)
        Me.dgwAttivi.TabIndex = 0
        '
        'bAccetta
        '
        Me.bAccetta.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bAccetta.Location = New System.Drawing.Point(12, 206)
        Me.bAccetta.Name = "bAccetta"
        Me.bAccetta.Size = New System.Drawing.Size(75, 23)
        Me.bAccetta.TabIndex = 1
        Me.bAccetta.Text = "Accetta"
        Me.bAccetta.UseVisualStyleBackColor = True
        '
        'bEsci
        '
        Me.bEsci.Location = New System.Drawing.Point(519, 385)
        Me.bEsci.Name = "bEsci"
        Me.bEsci.Size = New System.Drawing.Size(75, 23)
        Me.bEsci.TabIndex = 2
        Me.bEsci.Text = "Esci"
        Me.bEsci.UseVisualStyleBackColor = True
        Me.bEsci.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'bAnnullaSel
        '
        Me.bAnnullaSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAnnullaSel.Location = New System.Drawing.Point(630, 206)
        Me.bAnnullaSel.Name = "bAnnullaSel"
        Me.bAnnullaSel.Size = New System.Drawing.Size(113, 23)
        Me.bAnnullaSel.TabIndex = 3
        Me.bAnnullaSel.Text = "Annulla Selezione"
        Me.bAnnullaSel.UseVisualStyleBackColor = True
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
        'Note
        '
        Me.Note.HeaderText = "Note"
        Me.Note.Name = "Note"
        Me.Note.ReadOnly = True
        Me.Note.Width = 50
        '
        'fAllarmiAttivi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(755, 241)
        Me.Controls.Add(Me.bAnnullaSel)
        Me.Controls.Add(Me.bEsci)
        Me.Controls.Add(Me.bAccetta)
        Me.Controls.Add(Me.dgwAttivi)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fAllarmiAttivi"
        Me.Text = "Allarmi Attivi"
        CType(Me.dgwAttivi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgwAttivi As System.Windows.Forms.DataGridView
    Friend WithEvents bAccetta As System.Windows.Forms.Button
    Friend WithEvents bEsci As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents bAnnullaSel As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoInizio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IDIng As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoAcc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tempoFine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AccDA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Note As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
