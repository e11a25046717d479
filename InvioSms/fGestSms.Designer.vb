<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fGestSms
    Inherits ClassiBase.fCollPlus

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fGestSms))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.tbSoggetto = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbAbilitaOrario = New System.Windows.Forms.CheckBox
        Me.dgwSms = New System.Windows.Forms.DataGridView
        Me.Numero = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Descrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbBaud = New System.Windows.Forms.ComboBox
        Me.cbPorta = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.tbStForDL = New System.Windows.Forms.TextBox
        Me.lStForDL = New System.Windows.Forms.Label
        Me.tbStForRt = New System.Windows.Forms.TextBox
        Me.lStForRT = New System.Windows.Forms.Label
        Me.tbStSogg = New System.Windows.Forms.TextBox
        Me.lStOgg = New System.Windows.Forms.Label
        Me.lTimeout = New System.Windows.Forms.Label
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgwSms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tbSoggetto)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 209)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(166, 60)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Personalizza Sms Allarmi"
        '
        'tbSoggetto
        '
        Me.tbSoggetto.Location = New System.Drawing.Point(9, 32)
        Me.tbSoggetto.MaxLength = 100
        Me.tbSoggetto.Name = "tbSoggetto"
        Me.tbSoggetto.Size = New System.Drawing.Size(151, 20)
        Me.tbSoggetto.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Formato Sms:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cbAbilitaOrario)
        Me.GroupBox2.Controls.Add(Me.dgwSms)
        Me.GroupBox2.Location = New System.Drawing.Point(190, 52)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(365, 217)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lista Numeri"
        '
        'cbAbilitaOrario
        '
        Me.cbAbilitaOrario.AutoSize = True
        Me.cbAbilitaOrario.Location = New System.Drawing.Point(7, 18)
        Me.cbAbilitaOrario.Name = "cbAbilitaOrario"
        Me.cbAbilitaOrario.Size = New System.Drawing.Size(154, 17)
        Me.cbAbilitaOrario.TabIndex = 6
        Me.cbAbilitaOrario.Text = "Abilita Gestione Reperibilità"
        Me.cbAbilitaOrario.UseVisualStyleBackColor = True
        '
        'dgwSms
        '
        Me.dgwSms.AllowUserToAddRows = False
        Me.dgwSms.AllowUserToDeleteRows = False
        Me.dgwSms.AllowUserToResizeRows = False
        Me.dgwSms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgwSms.BackgroundColor = System.Drawing.Color.White
        Me.dgwSms.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgwSms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwSms.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Numero, Me.Descrizione})
        Me.dgwSms.Location = New System.Drawing.Point(7, 41)
        Me.dgwSms.MultiSelect = False
        Me.dgwSms.Name = "dgwSms"
        Me.dgwSms.ReadOnly = True
        Me.dgwSms.RowHeadersVisible = False
        Me.dgwSms.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwSms.Size = New System.Drawing.Size(352, 170)
        Me.dgwSms.TabIndex = 7
        '
        'Numero
        '
        Me.Numero.HeaderText = "Numero"
        Me.Numero.Name = "Numero"
        Me.Numero.ReadOnly = True
        Me.Numero.Width = 150
        '
        'Descrizione
        '
        Me.Descrizione.HeaderText = "Descrizione"
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.ReadOnly = True
        Me.Descrizione.Width = 200
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.nudTimeout)
        Me.GroupBox1.Controls.Add(Me.lTimeout)
        Me.GroupBox1.Controls.Add(Me.cbBaud)
        Me.GroupBox1.Controls.Add(Me.cbPorta)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(166, 151)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Impostazioni Modem"
        '
        'cbBaud
        '
        Me.cbBaud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBaud.FormattingEnabled = True
        Me.cbBaud.Location = New System.Drawing.Point(7, 78)
        Me.cbBaud.Name = "cbBaud"
        Me.cbBaud.Size = New System.Drawing.Size(121, 21)
        Me.cbBaud.TabIndex = 2
        '
        'cbPorta
        '
        Me.cbPorta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPorta.FormattingEnabled = True
        Me.cbPorta.Location = New System.Drawing.Point(7, 34)
        Me.cbPorta.Name = "cbPorta"
        Me.cbPorta.Size = New System.Drawing.Size(86, 21)
        Me.cbPorta.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Baud Rate:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Porta:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbStForDL)
        Me.GroupBox4.Controls.Add(Me.lStForDL)
        Me.GroupBox4.Controls.Add(Me.tbStForRt)
        Me.GroupBox4.Controls.Add(Me.lStForRT)
        Me.GroupBox4.Controls.Add(Me.tbStSogg)
        Me.GroupBox4.Controls.Add(Me.lStOgg)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 275)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(548, 76)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Personalizza Sms Stato del Sistema"
        '
        'tbStForDL
        '
        Me.tbStForDL.Location = New System.Drawing.Point(366, 46)
        Me.tbStForDL.MaxLength = 100
        Me.tbStForDL.Name = "tbStForDL"
        Me.tbStForDL.Size = New System.Drawing.Size(175, 20)
        Me.tbStForDL.TabIndex = 11
        '
        'lStForDL
        '
        Me.lStForDL.Location = New System.Drawing.Point(290, 49)
        Me.lStForDL.Name = "lStForDL"
        Me.lStForDL.Size = New System.Drawing.Size(70, 13)
        Me.lStForDL.TabIndex = 7
        Me.lStForDL.Text = "Formato DL:"
        Me.lStForDL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStForRt
        '
        Me.tbStForRt.Location = New System.Drawing.Point(83, 45)
        Me.tbStForRt.MaxLength = 100
        Me.tbStForRt.Name = "tbStForRt"
        Me.tbStForRt.Size = New System.Drawing.Size(176, 20)
        Me.tbStForRt.TabIndex = 10
        '
        'lStForRT
        '
        Me.lStForRT.Location = New System.Drawing.Point(7, 49)
        Me.lStForRT.Name = "lStForRT"
        Me.lStForRT.Size = New System.Drawing.Size(70, 13)
        Me.lStForRT.TabIndex = 5
        Me.lStForRT.Text = "Formato RT:"
        Me.lStForRT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStSogg
        '
        Me.tbStSogg.Location = New System.Drawing.Point(102, 19)
        Me.tbStSogg.MaxLength = 50
        Me.tbStSogg.Name = "tbStSogg"
        Me.tbStSogg.Size = New System.Drawing.Size(278, 20)
        Me.tbStSogg.TabIndex = 9
        '
        'lStOgg
        '
        Me.lStOgg.Location = New System.Drawing.Point(6, 22)
        Me.lStOgg.Name = "lStOgg"
        Me.lStOgg.Size = New System.Drawing.Size(90, 13)
        Me.lStOgg.TabIndex = 4
        Me.lStOgg.Text = "Intestazione Sms:"
        Me.lStOgg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lTimeout
        '
        Me.lTimeout.AutoSize = True
        Me.lTimeout.Location = New System.Drawing.Point(4, 106)
        Me.lTimeout.Name = "lTimeout"
        Me.lTimeout.Size = New System.Drawing.Size(118, 13)
        Me.lTimeout.TabIndex = 3
        Me.lTimeout.Text = "Timeout Comando (ms):"
        '
        'nudTimeout
        '
        Me.nudTimeout.Location = New System.Drawing.Point(7, 122)
        Me.nudTimeout.Maximum = New Decimal(New Integer() {600000, 0, 0, 0})
        Me.nudTimeout.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(86, 20)
        Me.nudTimeout.TabIndex = 4
        Me.nudTimeout.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'fGestSms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(567, 383)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CopiaVisible = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MenuText = "Numeri"
        Me.Name = "fGestSms"
        Me.Text = "Configurazione Sms"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.Controls.SetChildIndex(Me.GroupBox4, 0)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.dgwSms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tbSoggetto As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dgwSms As System.Windows.Forms.DataGridView
    Friend WithEvents Numero As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cbPorta As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbAbilitaOrario As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents tbStForDL As System.Windows.Forms.TextBox
    Friend WithEvents lStForDL As System.Windows.Forms.Label
    Friend WithEvents tbStForRt As System.Windows.Forms.TextBox
    Friend WithEvents lStForRT As System.Windows.Forms.Label
    Friend WithEvents tbStSogg As System.Windows.Forms.TextBox
    Friend WithEvents lStOgg As System.Windows.Forms.Label
    Friend WithEvents lTimeout As System.Windows.Forms.Label
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
End Class
