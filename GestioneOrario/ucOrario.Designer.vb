<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucOrario
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.bAnnulla = New System.Windows.Forms.Button
        Me.bDisattivaSel = New System.Windows.Forms.Button
        Me.bAttivaSel = New System.Windows.Forms.Button
        Me.bDisattivaTutto = New System.Windows.Forms.Button
        Me.bAttivaTutto = New System.Windows.Forms.Button
        Me.dgwOrario = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column17 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column18 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column19 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column21 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column22 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column23 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column24 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgwOrario, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bAnnulla)
        Me.GroupBox1.Controls.Add(Me.bDisattivaSel)
        Me.GroupBox1.Controls.Add(Me.bAttivaSel)
        Me.GroupBox1.Controls.Add(Me.bDisattivaTutto)
        Me.GroupBox1.Controls.Add(Me.bAttivaTutto)
        Me.GroupBox1.Controls.Add(Me.dgwOrario)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(670, 250)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Orario reperibilità"
        '
        'bAnnulla
        '
        Me.bAnnulla.Enabled = False
        Me.bAnnulla.Location = New System.Drawing.Point(422, 219)
        Me.bAnnulla.Name = "bAnnulla"
        Me.bAnnulla.Size = New System.Drawing.Size(81, 23)
        Me.bAnnulla.TabIndex = 6
        Me.bAnnulla.Text = "Annulla"
        Me.bAnnulla.UseVisualStyleBackColor = True
        '
        'bDisattivaSel
        '
        Me.bDisattivaSel.Location = New System.Drawing.Point(306, 219)
        Me.bDisattivaSel.Name = "bDisattivaSel"
        Me.bDisattivaSel.Size = New System.Drawing.Size(110, 23)
        Me.bDisattivaSel.TabIndex = 5
        Me.bDisattivaSel.Text = "Disattiva Selezionati"
        Me.bDisattivaSel.UseVisualStyleBackColor = True
        '
        'bAttivaSel
        '
        Me.bAttivaSel.Location = New System.Drawing.Point(190, 219)
        Me.bAttivaSel.Name = "bAttivaSel"
        Me.bAttivaSel.Size = New System.Drawing.Size(110, 23)
        Me.bAttivaSel.TabIndex = 4
        Me.bAttivaSel.Text = "Attiva Selezionati"
        Me.bAttivaSel.UseVisualStyleBackColor = True
        '
        'bDisattivaTutto
        '
        Me.bDisattivaTutto.Location = New System.Drawing.Point(94, 219)
        Me.bDisattivaTutto.Name = "bDisattivaTutto"
        Me.bDisattivaTutto.Size = New System.Drawing.Size(90, 23)
        Me.bDisattivaTutto.TabIndex = 3
        Me.bDisattivaTutto.Text = "Disattiva Tutto"
        Me.bDisattivaTutto.UseVisualStyleBackColor = True
        '
        'bAttivaTutto
        '
        Me.bAttivaTutto.Location = New System.Drawing.Point(7, 219)
        Me.bAttivaTutto.Name = "bAttivaTutto"
        Me.bAttivaTutto.Size = New System.Drawing.Size(81, 23)
        Me.bAttivaTutto.TabIndex = 2
        Me.bAttivaTutto.Text = "Attiva Tutto"
        Me.bAttivaTutto.UseVisualStyleBackColor = True
        '
        'dgwOrario
        '
        Me.dgwOrario.AllowUserToAddRows = False
        Me.dgwOrario.AllowUserToDeleteRows = False
        Me.dgwOrario.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwOrario.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgwOrario.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwOrario.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column15, Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22, Me.Column23, Me.Column24})
        Me.dgwOrario.Location = New System.Drawing.Point(7, 21)
        Me.dgwOrario.Name = "dgwOrario"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgwOrario.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgwOrario.RowHeadersWidth = 55
        DataGridViewCellStyle3.NullValue = False
        Me.dgwOrario.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgwOrario.RowTemplate.Height = 24
        Me.dgwOrario.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgwOrario.ShowEditingIcon = False
        Me.dgwOrario.Size = New System.Drawing.Size(657, 192)
        Me.dgwOrario.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.HeaderText = "0"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 25
        '
        'Column2
        '
        Me.Column2.HeaderText = "1"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 25
        '
        'Column3
        '
        Me.Column3.HeaderText = "2"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 25
        '
        'Column4
        '
        Me.Column4.HeaderText = "3"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 25
        '
        'Column5
        '
        Me.Column5.HeaderText = "4"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 25
        '
        'Column6
        '
        Me.Column6.HeaderText = "5"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 25
        '
        'Column7
        '
        Me.Column7.HeaderText = "6"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 25
        '
        'Column8
        '
        Me.Column8.HeaderText = "7"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 25
        '
        'Column9
        '
        Me.Column9.HeaderText = "8"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 25
        '
        'Column10
        '
        Me.Column10.HeaderText = "9"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 25
        '
        'Column11
        '
        Me.Column11.HeaderText = "10"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 25
        '
        'Column12
        '
        Me.Column12.HeaderText = "11"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 25
        '
        'Column13
        '
        Me.Column13.HeaderText = "12"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 25
        '
        'Column14
        '
        Me.Column14.HeaderText = "13"
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 25
        '
        'Column15
        '
        Me.Column15.HeaderText = "14"
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 25
        '
        'Column16
        '
        Me.Column16.HeaderText = "15"
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 25
        '
        'Column17
        '
        Me.Column17.HeaderText = "16"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 25
        '
        'Column18
        '
        Me.Column18.HeaderText = "17"
        Me.Column18.Name = "Column18"
        Me.Column18.Width = 25
        '
        'Column19
        '
        Me.Column19.HeaderText = "18"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 25
        '
        'Column20
        '
        Me.Column20.HeaderText = "19"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 25
        '
        'Column21
        '
        Me.Column21.HeaderText = "20"
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 25
        '
        'Column22
        '
        Me.Column22.HeaderText = "21"
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 25
        '
        'Column23
        '
        Me.Column23.HeaderText = "22"
        Me.Column23.Name = "Column23"
        Me.Column23.Width = 25
        '
        'Column24
        '
        Me.Column24.HeaderText = "23"
        Me.Column24.Name = "Column24"
        Me.Column24.Width = 25
        '
        'ucOrario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ucOrario"
        Me.Size = New System.Drawing.Size(680, 260)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgwOrario, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgwOrario As System.Windows.Forms.DataGridView
    Friend WithEvents bDisattivaSel As System.Windows.Forms.Button
    Friend WithEvents bAttivaSel As System.Windows.Forms.Button
    Friend WithEvents bDisattivaTutto As System.Windows.Forms.Button
    Friend WithEvents bAttivaTutto As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents bAnnulla As System.Windows.Forms.Button

End Class
