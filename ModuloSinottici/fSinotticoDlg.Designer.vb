<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSinotticoDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lDescrizione = New System.Windows.Forms.Label
        Me.tbDescrizione = New System.Windows.Forms.TextBox
        Me.lImmagine = New System.Windows.Forms.Label
        Me.tbImmagine = New System.Windows.Forms.TextBox
        Me.bSfoglia = New System.Windows.Forms.Button
        Me.lTipo = New System.Windows.Forms.Label
        Me.cbTipo = New System.Windows.Forms.ComboBox
        Me.lID = New System.Windows.Forms.Label
        Me.cbID = New System.Windows.Forms.ComboBox
        Me.lAzione = New System.Windows.Forms.Label
        Me.cbAzione = New System.Windows.Forms.ComboBox
        Me.lIstruzioni = New System.Windows.Forms.Label
        Me.pImmagine = New System.Windows.Forms.Panel
        Me.pbImmagine = New System.Windows.Forms.PictureBox
        Me.dgwElementi = New System.Windows.Forms.DataGridView
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colY = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAzione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.bRimuovi = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        CType(Me.pbImmagine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwElementi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pImmagine.SuspendLayout()
        Me.SuspendLayout()
        'lDescrizione
        Me.lDescrizione.AutoSize = True
        Me.lDescrizione.Location = New System.Drawing.Point(10, 12)
        Me.lDescrizione.Text = "Descrizione:"
        Me.lDescrizione.Name = "lDescrizione"
        'tbDescrizione
        Me.tbDescrizione.Location = New System.Drawing.Point(100, 9)
        Me.tbDescrizione.Size = New System.Drawing.Size(250, 20)
        Me.tbDescrizione.MaxLength = 50
        Me.tbDescrizione.Name = "tbDescrizione"
        'lImmagine
        Me.lImmagine.AutoSize = True
        Me.lImmagine.Location = New System.Drawing.Point(10, 40)
        Me.lImmagine.Text = "Immagine:"
        Me.lImmagine.Name = "lImmagine"
        'tbImmagine
        Me.tbImmagine.Location = New System.Drawing.Point(100, 37)
        Me.tbImmagine.Size = New System.Drawing.Size(250, 20)
        Me.tbImmagine.ReadOnly = True
        Me.tbImmagine.Name = "tbImmagine"
        'bSfoglia
        Me.bSfoglia.Location = New System.Drawing.Point(356, 35)
        Me.bSfoglia.Size = New System.Drawing.Size(30, 23)
        Me.bSfoglia.Text = "..."
        Me.bSfoglia.Name = "bSfoglia"
        'lTipo
        Me.lTipo.AutoSize = True
        Me.lTipo.Location = New System.Drawing.Point(10, 68)
        Me.lTipo.Text = "Elemento:"
        Me.lTipo.Name = "lTipo"
        'cbTipo
        Me.cbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipo.Location = New System.Drawing.Point(100, 65)
        Me.cbTipo.Size = New System.Drawing.Size(110, 21)
        Me.cbTipo.Name = "cbTipo"
        'lID
        Me.lID.AutoSize = True
        Me.lID.Location = New System.Drawing.Point(220, 68)
        Me.lID.Text = "ID:"
        Me.lID.Name = "lID"
        'cbID
        Me.cbID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbID.Location = New System.Drawing.Point(250, 65)
        Me.cbID.Size = New System.Drawing.Size(160, 21)
        Me.cbID.Name = "cbID"
        'lAzione
        Me.lAzione.AutoSize = True
        Me.lAzione.Location = New System.Drawing.Point(420, 68)
        Me.lAzione.Text = "Comando:"
        Me.lAzione.Name = "lAzione"
        'cbAzione
        Me.cbAzione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAzione.Location = New System.Drawing.Point(490, 65)
        Me.cbAzione.Size = New System.Drawing.Size(120, 21)
        Me.cbAzione.Name = "cbAzione"
        'lIstruzioni
        Me.lIstruzioni.AutoSize = True
        Me.lIstruzioni.Location = New System.Drawing.Point(10, 94)
        Me.lIstruzioni.Text = "Fare clic sull'immagine per posizionare l'elemento scelto."
        Me.lIstruzioni.Name = "lIstruzioni"
        'pImmagine
        Me.pImmagine.AutoScroll = True
        Me.pImmagine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pImmagine.Location = New System.Drawing.Point(10, 112)
        Me.pImmagine.Size = New System.Drawing.Size(680, 300)
        Me.pImmagine.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pImmagine.Controls.Add(Me.pbImmagine)
        Me.pImmagine.Name = "pImmagine"
        'pbImmagine
        Me.pbImmagine.Location = New System.Drawing.Point(0, 0)
        Me.pbImmagine.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbImmagine.MinimumSize = New System.Drawing.Size(200, 150)
        Me.pbImmagine.Name = "pbImmagine"
        'dgwElementi
        Me.dgwElementi.AllowUserToAddRows = False
        Me.dgwElementi.AllowUserToDeleteRows = False
        Me.dgwElementi.RowHeadersVisible = False
        Me.dgwElementi.ReadOnly = True
        Me.dgwElementi.MultiSelect = False
        Me.dgwElementi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwElementi.BackgroundColor = System.Drawing.Color.White
        Me.dgwElementi.Location = New System.Drawing.Point(10, 420)
        Me.dgwElementi.Size = New System.Drawing.Size(580, 120)
        Me.dgwElementi.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwElementi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colTipo, Me.colID, Me.colX, Me.colY, Me.colAzione})
        Me.dgwElementi.Name = "dgwElementi"
        Me.colTipo.HeaderText = "Elemento"
        Me.colTipo.Name = "colTipo"
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.Width = 150
        Me.colX.HeaderText = "X"
        Me.colX.Name = "colX"
        Me.colX.Width = 60
        Me.colY.HeaderText = "Y"
        Me.colY.Name = "colY"
        Me.colY.Width = 60
        Me.colAzione.HeaderText = "Comando"
        Me.colAzione.Name = "colAzione"
        Me.colAzione.Width = 120
        'bRimuovi
        Me.bRimuovi.Location = New System.Drawing.Point(600, 420)
        Me.bRimuovi.Size = New System.Drawing.Size(90, 23)
        Me.bRimuovi.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bRimuovi.Text = "Rimuovi"
        Me.bRimuovi.Name = "bRimuovi"
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(530, 550)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Name = "OK_Button"
        'Cancel_Button
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(615, 550)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Cancel_Button.Text = "Annulla"
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'fSinotticoDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 584)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lDescrizione, Me.tbDescrizione, Me.lImmagine, Me.tbImmagine, Me.bSfoglia, Me.lTipo, Me.cbTipo, Me.lID, Me.cbID, Me.lAzione, Me.cbAzione, Me.lIstruzioni, Me.pImmagine, Me.dgwElementi, Me.bRimuovi, Me.OK_Button, Me.Cancel_Button})
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "fSinotticoDlg"
        Me.Text = "Sinottico"
        CType(Me.pbImmagine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwElementi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pImmagine.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lDescrizione As System.Windows.Forms.Label
    Friend WithEvents tbDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lImmagine As System.Windows.Forms.Label
    Friend WithEvents tbImmagine As System.Windows.Forms.TextBox
    Friend WithEvents bSfoglia As System.Windows.Forms.Button
    Friend WithEvents lTipo As System.Windows.Forms.Label
    Friend WithEvents cbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lID As System.Windows.Forms.Label
    Friend WithEvents cbID As System.Windows.Forms.ComboBox
    Friend WithEvents lAzione As System.Windows.Forms.Label
    Friend WithEvents cbAzione As System.Windows.Forms.ComboBox
    Friend WithEvents lIstruzioni As System.Windows.Forms.Label
    Friend WithEvents pImmagine As System.Windows.Forms.Panel
    Friend WithEvents pbImmagine As System.Windows.Forms.PictureBox
    Friend WithEvents dgwElementi As System.Windows.Forms.DataGridView
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAzione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents bRimuovi As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
