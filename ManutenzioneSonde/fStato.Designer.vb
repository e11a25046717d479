<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStato
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStato))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.bCambiaStato = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.bCerca = New System.Windows.Forms.ToolStripButton
        Me.lDa = New System.Windows.Forms.ToolStripLabel
        Me.tbDa = New System.Windows.Forms.ToolStripTextBox
        Me.lA = New System.Windows.Forms.ToolStripLabel
        Me.tbA = New System.Windows.Forms.ToolStripTextBox
        Me.lTipo = New System.Windows.Forms.ToolStripLabel
        Me.cbTipoSonda = New System.Windows.Forms.ToolStripComboBox
        Me.lId = New System.Windows.Forms.ToolStripLabel
        Me.cbID = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.bEsporta = New System.Windows.Forms.ToolStripButton
        Me.cbEsporta = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.bStampa = New System.Windows.Forms.ToolStripButton
        Me.gbStato = New System.Windows.Forms.GroupBox
        Me.dgwStato = New System.Windows.Forms.DataGridView
        Me.DataOra = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TipoSonda = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CAMPO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Valore = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Ut = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pdSt = New System.Windows.Forms.PrintDialog
        Me.ToolStrip1.SuspendLayout()
        Me.gbStato.SuspendLayout()
        CType(Me.dgwStato, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bCambiaStato, Me.ToolStripSeparator1, Me.bCerca, Me.lDa, Me.tbDa, Me.lA, Me.tbA, Me.lTipo, Me.cbTipoSonda, Me.lId, Me.cbID, Me.ToolStripSeparator2, Me.bEsporta, Me.cbEsporta, Me.ToolStripSeparator3, Me.bStampa})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(723, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bCambiaStato
        '
        Me.bCambiaStato.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCambiaStato.Image = CType(resources.GetObject("bCambiaStato.Image"), System.Drawing.Image)
        Me.bCambiaStato.ImageTransparentColor = System.Drawing.Color.Black
        Me.bCambiaStato.Name = "bCambiaStato"
        Me.bCambiaStato.Size = New System.Drawing.Size(23, 22)
        Me.bCambiaStato.Text = "ToolStripButton1"
        Me.bCambiaStato.ToolTipText = "Cambia Stato Ingresso/Uscita"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'bCerca
        '
        Me.bCerca.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCerca.Image = CType(resources.GetObject("bCerca.Image"), System.Drawing.Image)
        Me.bCerca.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCerca.Name = "bCerca"
        Me.bCerca.Size = New System.Drawing.Size(23, 22)
        Me.bCerca.Text = "ToolStripButton1"
        Me.bCerca.ToolTipText = "Cerca Modifica Stato"
        '
        'lDa
        '
        Me.lDa.Name = "lDa"
        Me.lDa.Size = New System.Drawing.Size(77, 22)
        Me.lDa.Text = " Inizio Ricerca:"
        '
        'tbDa
        '
        Me.tbDa.Name = "tbDa"
        Me.tbDa.Size = New System.Drawing.Size(100, 25)
        Me.tbDa.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'lA
        '
        Me.lA.Name = "lA"
        Me.lA.Size = New System.Drawing.Size(72, 22)
        Me.lA.Text = " Fine Ricerca:"
        '
        'tbA
        '
        Me.tbA.Name = "tbA"
        Me.tbA.Size = New System.Drawing.Size(100, 25)
        Me.tbA.TextBox.MinimumSize = New System.Drawing.Size(140, 0)
        '
        'lTipo
        '
        Me.lTipo.Name = "lTipo"
        Me.lTipo.Size = New System.Drawing.Size(67, 22)
        Me.lTipo.Text = " Tipo Sonda:"
        '
        'cbTipoSonda
        '
        Me.cbTipoSonda.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoSonda.Name = "cbTipoSonda"
        Me.cbTipoSonda.Size = New System.Drawing.Size(80, 25)
        '
        'lId
        '
        Me.lId.Name = "lId"
        Me.lId.Size = New System.Drawing.Size(25, 22)
        Me.lId.Text = " ID:"
        '
        'cbID
        '
        Me.cbID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbID.DropDownWidth = 160
        Me.cbID.Name = "cbID"
        Me.cbID.Size = New System.Drawing.Size(80, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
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
        Me.cbEsporta.Size = New System.Drawing.Size(75, 21)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'bStampa
        '
        Me.bStampa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStampa.Image = CType(resources.GetObject("bStampa.Image"), System.Drawing.Image)
        Me.bStampa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStampa.Name = "bStampa"
        Me.bStampa.Size = New System.Drawing.Size(23, 20)
        Me.bStampa.Text = "ToolStripButton1"
        Me.bStampa.ToolTipText = "Stampa"
        '
        'gbStato
        '
        Me.gbStato.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbStato.Controls.Add(Me.dgwStato)
        Me.gbStato.Location = New System.Drawing.Point(12, 28)
        Me.gbStato.Name = "gbStato"
        Me.gbStato.Size = New System.Drawing.Size(699, 381)
        Me.gbStato.TabIndex = 5
        Me.gbStato.TabStop = False
        Me.gbStato.Text = "Storico Modifiche Stato Ingressi/Uscite"
        '
        'dgwStato
        '
        Me.dgwStato.AllowUserToAddRows = False
        Me.dgwStato.AllowUserToDeleteRows = False
        Me.dgwStato.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgwStato.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwStato.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataOra, Me.TipoSonda, Me.ID, Me.CAMPO, Me.Valore, Me.Ut})
        Me.dgwStato.Location = New System.Drawing.Point(6, 19)
        Me.dgwStato.MultiSelect = False
        Me.dgwStato.Name = "dgwStato"
        Me.dgwStato.ReadOnly = True
        Me.dgwStato.RowHeadersVisible = False
        Me.dgwStato.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwStato.Size = New System.Drawing.Size(687, 356)
        Me.dgwStato.TabIndex = 0
        '
        'DataOra
        '
        Me.DataOra.FillWeight = 102.4182!
        Me.DataOra.HeaderText = "Data/Ora Modifica"
        Me.DataOra.Name = "DataOra"
        Me.DataOra.ReadOnly = True
        Me.DataOra.Width = 130
        '
        'TipoSonda
        '
        Me.TipoSonda.FillWeight = 93.72855!
        Me.TipoSonda.HeaderText = "Tipo Sonda"
        Me.TipoSonda.Name = "TipoSonda"
        Me.TipoSonda.ReadOnly = True
        '
        'ID
        '
        Me.ID.FillWeight = 56.48286!
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 120
        '
        'CAMPO
        '
        Me.CAMPO.FillWeight = 104.1788!
        Me.CAMPO.HeaderText = "Campo"
        Me.CAMPO.Name = "CAMPO"
        Me.CAMPO.ReadOnly = True
        Me.CAMPO.Width = 120
        '
        'Valore
        '
        Me.Valore.FillWeight = 113.0943!
        Me.Valore.HeaderText = "Valore"
        Me.Valore.Name = "Valore"
        Me.Valore.ReadOnly = True
        Me.Valore.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Valore.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Valore.Width = 70
        '
        'Ut
        '
        Me.Ut.FillWeight = 130.0973!
        Me.Ut.HeaderText = "Utente"
        Me.Ut.Name = "Ut"
        Me.Ut.ReadOnly = True
        Me.Ut.Width = 120
        '
        'pdSt
        '
        Me.pdSt.UseEXDialog = True
        '
        'fStato
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(723, 421)
        Me.Controls.Add(Me.gbStato)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fStato"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Stato Ingressi/Uscite"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.gbStato.ResumeLayout(False)
        CType(Me.dgwStato, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents bCerca As System.Windows.Forms.ToolStripButton
    Friend WithEvents lDa As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbDa As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lA As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbA As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lTipo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbTipoSonda As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lId As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbID As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents gbStato As System.Windows.Forms.GroupBox
    Friend WithEvents dgwStato As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bCambiaStato As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents cbEsporta As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents pdSt As System.Windows.Forms.PrintDialog
    Friend WithEvents DataOra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TipoSonda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CAMPO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Valore As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Ut As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
