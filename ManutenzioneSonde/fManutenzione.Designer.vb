<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fManutenzione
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fManutenzione))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.bIntervento = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bCerca = New System.Windows.Forms.ToolStripButton()
        Me.lDa = New System.Windows.Forms.ToolStripLabel()
        Me.tbDa = New System.Windows.Forms.ToolStripTextBox()
        Me.lA = New System.Windows.Forms.ToolStripLabel()
        Me.tbA = New System.Windows.Forms.ToolStripTextBox()
        Me.lTipo = New System.Windows.Forms.ToolStripLabel()
        Me.cbTipoSonda = New System.Windows.Forms.ToolStripComboBox()
        Me.lId = New System.Windows.Forms.ToolStripLabel()
        Me.cbID = New System.Windows.Forms.ToolStripComboBox()
        Me.gbInterventi = New System.Windows.Forms.GroupBox()
        Me.dgwInterventi = New System.Windows.Forms.DataGridView()
        Me.DataOraInizio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataOraFine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TipoIntervento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CalAlt = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ValCal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Note = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.bEsporta = New System.Windows.Forms.ToolStripButton()
        Me.cbEsporta = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.bStampa = New System.Windows.Forms.ToolStripButton()
        Me.pdMan = New System.Windows.Forms.PrintDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.gbInterventi.SuspendLayout()
        CType(Me.dgwInterventi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bIntervento, Me.ToolStripSeparator1, Me.bCerca, Me.lDa, Me.tbDa, Me.lA, Me.tbA, Me.lTipo, Me.cbTipoSonda, Me.lId, Me.cbID, Me.ToolStripSeparator2, Me.bEsporta, Me.cbEsporta, Me.ToolStripSeparator3, Me.bStampa})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(811, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'bIntervento
        '
        Me.bIntervento.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bIntervento.Image = CType(resources.GetObject("bIntervento.Image"), System.Drawing.Image)
        Me.bIntervento.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bIntervento.Name = "bIntervento"
        Me.bIntervento.Size = New System.Drawing.Size(23, 22)
        Me.bIntervento.Text = "ToolStripButton1"
        Me.bIntervento.ToolTipText = "Registra Intervento"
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
        Me.bCerca.ToolTipText = "Cerca Interventi"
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
        'gbInterventi
        '
        Me.gbInterventi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbInterventi.Controls.Add(Me.dgwInterventi)
        Me.gbInterventi.Location = New System.Drawing.Point(12, 28)
        Me.gbInterventi.Name = "gbInterventi"
        Me.gbInterventi.Size = New System.Drawing.Size(787, 406)
        Me.gbInterventi.TabIndex = 6
        Me.gbInterventi.TabStop = False
        Me.gbInterventi.Text = "Interventi Eseguiti"
        '
        'dgwInterventi
        '
        Me.dgwInterventi.AllowUserToAddRows = False
        Me.dgwInterventi.AllowUserToDeleteRows = False
        Me.dgwInterventi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgwInterventi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwInterventi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataOraInizio, Me.DataOraFine, Me.Tipo, Me.ID, Me.TipoIntervento, Me.CalAlt, Me.ValCal, Me.Ut, Me.Note})
        Me.dgwInterventi.Location = New System.Drawing.Point(6, 19)
        Me.dgwInterventi.MultiSelect = False
        Me.dgwInterventi.Name = "dgwInterventi"
        Me.dgwInterventi.ReadOnly = True
        Me.dgwInterventi.RowHeadersVisible = False
        Me.dgwInterventi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwInterventi.Size = New System.Drawing.Size(775, 381)
        Me.dgwInterventi.TabIndex = 0
        '
        'DataOraInizio
        '
        Me.DataOraInizio.HeaderText = "Data/Ora Inizio"
        Me.DataOraInizio.Name = "DataOraInizio"
        Me.DataOraInizio.ReadOnly = True
        Me.DataOraInizio.Width = 110
        '
        'DataOraFine
        '
        Me.DataOraFine.HeaderText = "Data/Ora Fine"
        Me.DataOraFine.Name = "DataOraFine"
        Me.DataOraFine.ReadOnly = True
        Me.DataOraFine.Width = 110
        '
        'Tipo
        '
        Me.Tipo.HeaderText = "Tipo"
        Me.Tipo.Name = "Tipo"
        Me.Tipo.ReadOnly = True
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 120
        '
        'TipoIntervento
        '
        Me.TipoIntervento.HeaderText = "Tipo Intervento"
        Me.TipoIntervento.Name = "TipoIntervento"
        Me.TipoIntervento.ReadOnly = True
        Me.TipoIntervento.Width = 150
        '
        'CalAlt
        '
        Me.CalAlt.HeaderText = "Cal. Alt."
        Me.CalAlt.Name = "CalAlt"
        Me.CalAlt.ReadOnly = True
        Me.CalAlt.Width = 50
        '
        'ValCal
        '
        Me.ValCal.HeaderText = "Val. Cal. (giorni)"
        Me.ValCal.Name = "ValCal"
        Me.ValCal.ReadOnly = True
        Me.ValCal.Width = 105
        '
        'Ut
        '
        Me.Ut.HeaderText = "Utente"
        Me.Ut.Name = "Ut"
        Me.Ut.ReadOnly = True
        '
        'Note
        '
        Me.Note.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Note.HeaderText = "Note"
        Me.Note.Name = "Note"
        Me.Note.ReadOnly = True
        Me.Note.Width = 55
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
        Me.cbEsporta.Size = New System.Drawing.Size(75, 25)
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
        Me.bStampa.Size = New System.Drawing.Size(23, 22)
        Me.bStampa.Text = "ToolStripButton1"
        Me.bStampa.ToolTipText = "Stampa"
        '
        'pdMan
        '
        Me.pdMan.UseEXDialog = True
        '
        'fManutenzione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(811, 446)
        Me.Controls.Add(Me.gbInterventi)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fManutenzione"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Interventi"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.gbInterventi.ResumeLayout(False)
        CType(Me.dgwInterventi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents bIntervento As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lDa As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbDa As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents lA As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbA As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents bCerca As System.Windows.Forms.ToolStripButton
    Friend WithEvents lTipo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbTipoSonda As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lId As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbID As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents gbInterventi As System.Windows.Forms.GroupBox
    Friend WithEvents dgwInterventi As System.Windows.Forms.DataGridView
    Friend WithEvents DataOraInizio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataOraFine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TipoIntervento As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CalAlt As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ValCal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Note As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bEsporta As System.Windows.Forms.ToolStripButton
    Friend WithEvents cbEsporta As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bStampa As System.Windows.Forms.ToolStripButton
    Friend WithEvents pdMan As System.Windows.Forms.PrintDialog

End Class
