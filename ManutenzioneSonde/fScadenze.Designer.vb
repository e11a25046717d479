<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fScadenze
    Inherits ClassiBase.fCollPlus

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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fScadenze))
        Me.gbScadenze = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lCalID = New System.Windows.Forms.Label()
        Me.lManutID = New System.Windows.Forms.Label()
        Me.lCalData = New System.Windows.Forms.Label()
        Me.lManutData = New System.Windows.Forms.Label()
        Me.lCalStr = New System.Windows.Forms.Label()
        Me.lManutStr = New System.Windows.Forms.Label()
        Me.gbTutteSc = New System.Windows.Forms.GroupBox()
        Me.dgwScad = New System.Windows.Forms.DataGridView()
        Me.Num = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbScadenze.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.gbTutteSc.SuspendLayout()
        CType(Me.dgwScad, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbScadenze
        '
        Me.gbScadenze.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gbScadenze.Controls.Add(Me.TableLayoutPanel2)
        Me.gbScadenze.Location = New System.Drawing.Point(10, 52)
        Me.gbScadenze.Name = "gbScadenze"
        Me.gbScadenze.Size = New System.Drawing.Size(611, 94)
        Me.gbScadenze.TabIndex = 3
        Me.gbScadenze.TabStop = False
        Me.gbScadenze.Text = "Prossime Scadenze"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lCalID, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lManutID, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lCalData, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lManutData, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lCalStr, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lManutStr, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(599, 69)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'lCalID
        '
        Me.lCalID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCalID.AutoSize = True
        Me.lCalID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCalID.Location = New System.Drawing.Point(302, 50)
        Me.lCalID.Name = "lCalID"
        Me.lCalID.Size = New System.Drawing.Size(294, 13)
        Me.lCalID.TabIndex = 5
        Me.lCalID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lManutID
        '
        Me.lManutID.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lManutID.AutoSize = True
        Me.lManutID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lManutID.Location = New System.Drawing.Point(3, 50)
        Me.lManutID.Name = "lManutID"
        Me.lManutID.Size = New System.Drawing.Size(293, 13)
        Me.lManutID.TabIndex = 4
        Me.lManutID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lCalData
        '
        Me.lCalData.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCalData.AutoSize = True
        Me.lCalData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCalData.Location = New System.Drawing.Point(302, 27)
        Me.lCalData.Name = "lCalData"
        Me.lCalData.Size = New System.Drawing.Size(294, 13)
        Me.lCalData.TabIndex = 3
        Me.lCalData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lManutData
        '
        Me.lManutData.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lManutData.AutoSize = True
        Me.lManutData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lManutData.Location = New System.Drawing.Point(3, 27)
        Me.lManutData.Name = "lManutData"
        Me.lManutData.Size = New System.Drawing.Size(293, 13)
        Me.lManutData.TabIndex = 2
        Me.lManutData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lCalStr
        '
        Me.lCalStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lCalStr.AutoSize = True
        Me.lCalStr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lCalStr.Location = New System.Drawing.Point(302, 4)
        Me.lCalStr.Name = "lCalStr"
        Me.lCalStr.Size = New System.Drawing.Size(294, 13)
        Me.lCalStr.TabIndex = 1
        Me.lCalStr.Text = "Calibrazione:"
        Me.lCalStr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lManutStr
        '
        Me.lManutStr.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lManutStr.AutoSize = True
        Me.lManutStr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lManutStr.Location = New System.Drawing.Point(3, 4)
        Me.lManutStr.Name = "lManutStr"
        Me.lManutStr.Size = New System.Drawing.Size(293, 13)
        Me.lManutStr.TabIndex = 0
        Me.lManutStr.Text = "Manutenzione:"
        Me.lManutStr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbTutteSc
        '
        Me.gbTutteSc.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gbTutteSc.Controls.Add(Me.dgwScad)
        Me.gbTutteSc.Location = New System.Drawing.Point(10, 152)
        Me.gbTutteSc.Name = "gbTutteSc"
        Me.gbTutteSc.Size = New System.Drawing.Size(611, 231)
        Me.gbTutteSc.TabIndex = 5
        Me.gbTutteSc.TabStop = False
        Me.gbTutteSc.Text = "Tutte Le Scadenze"
        '
        'dgwScad
        '
        Me.dgwScad.AllowUserToAddRows = False
        Me.dgwScad.AllowUserToDeleteRows = False
        Me.dgwScad.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgwScad.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwScad.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Num, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.dgwScad.Location = New System.Drawing.Point(6, 19)
        Me.dgwScad.MultiSelect = False
        Me.dgwScad.Name = "dgwScad"
        Me.dgwScad.ReadOnly = True
        Me.dgwScad.RowHeadersVisible = False
        Me.dgwScad.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwScad.Size = New System.Drawing.Size(599, 206)
        Me.dgwScad.TabIndex = 1
        '
        'Num
        '
        Me.Num.HeaderText = "Num"
        Me.Num.Name = "Num"
        Me.Num.ReadOnly = True
        Me.Num.Width = 60
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Data/Ora"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 110
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 120
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Tipo Scadenza"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 180
        '
        'fScadenze
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(632, 408)
        Me.Controls.Add(Me.gbTutteSc)
        Me.Controls.Add(Me.gbScadenze)
        Me.CopiaVisible = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MenuText = "Scadenze"
        Me.Name = "fScadenze"
        Me.Text = "Gestione Scadenze"
        Me.Controls.SetChildIndex(Me.gbScadenze, 0)
        Me.Controls.SetChildIndex(Me.gbTutteSc, 0)
        Me.gbScadenze.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.gbTutteSc.ResumeLayout(False)
        CType(Me.dgwScad, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbScadenze As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lCalID As System.Windows.Forms.Label
    Friend WithEvents lManutID As System.Windows.Forms.Label
    Friend WithEvents lCalData As System.Windows.Forms.Label
    Friend WithEvents lManutData As System.Windows.Forms.Label
    Friend WithEvents lCalStr As System.Windows.Forms.Label
    Friend WithEvents lManutStr As System.Windows.Forms.Label
    Friend WithEvents gbTutteSc As System.Windows.Forms.GroupBox
    Friend WithEvents dgwScad As System.Windows.Forms.DataGridView
    Friend WithEvents Num As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
