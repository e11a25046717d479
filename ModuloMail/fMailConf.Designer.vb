<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMailConf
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMailConf))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.tbBody = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbSoggetto = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbAbilitaOrario = New System.Windows.Forms.CheckBox
        Me.dgwMail = New System.Windows.Forms.DataGridView
        Me.Indirizzo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Descrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.tbDominio = New System.Windows.Forms.TextBox
        Me.tbPassword = New System.Windows.Forms.TextBox
        Me.tbUtente = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbAbAut = New System.Windows.Forms.CheckBox
        Me.nudPort = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbSMTP = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbIndMitt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.tbStForDL = New System.Windows.Forms.TextBox
        Me.lStForDL = New System.Windows.Forms.Label
        Me.tbStForRt = New System.Windows.Forms.TextBox
        Me.lStForRT = New System.Windows.Forms.Label
        Me.tbStSogg = New System.Windows.Forms.TextBox
        Me.lStOgg = New System.Windows.Forms.Label
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.dgwMail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.tbBody)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.tbSoggetto)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(194, 286)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(366, 76)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Personalizza Mail Allarmi"
        '
        'tbBody
        '
        Me.tbBody.Location = New System.Drawing.Point(82, 46)
        Me.tbBody.MaxLength = 100
        Me.tbBody.Name = "tbBody"
        Me.tbBody.Size = New System.Drawing.Size(278, 20)
        Me.tbBody.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Formato Mail:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbSoggetto
        '
        Me.tbSoggetto.Location = New System.Drawing.Point(82, 19)
        Me.tbSoggetto.MaxLength = 50
        Me.tbSoggetto.Name = "tbSoggetto"
        Me.tbSoggetto.Size = New System.Drawing.Size(278, 20)
        Me.tbSoggetto.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Oggetto Mail:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cbAbilitaOrario)
        Me.GroupBox2.Controls.Add(Me.dgwMail)
        Me.GroupBox2.Location = New System.Drawing.Point(194, 52)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(366, 226)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Mailing List"
        '
        'cbAbilitaOrario
        '
        Me.cbAbilitaOrario.AutoSize = True
        Me.cbAbilitaOrario.Location = New System.Drawing.Point(6, 18)
        Me.cbAbilitaOrario.Name = "cbAbilitaOrario"
        Me.cbAbilitaOrario.Size = New System.Drawing.Size(154, 17)
        Me.cbAbilitaOrario.TabIndex = 7
        Me.cbAbilitaOrario.Text = "Abilita Gestione Reperibilità"
        Me.cbAbilitaOrario.UseVisualStyleBackColor = True
        '
        'dgwMail
        '
        Me.dgwMail.AllowUserToAddRows = False
        Me.dgwMail.AllowUserToDeleteRows = False
        Me.dgwMail.AllowUserToResizeRows = False
        Me.dgwMail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgwMail.BackgroundColor = System.Drawing.Color.White
        Me.dgwMail.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgwMail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwMail.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Indirizzo, Me.Descrizione})
        Me.dgwMail.Location = New System.Drawing.Point(7, 41)
        Me.dgwMail.MultiSelect = False
        Me.dgwMail.Name = "dgwMail"
        Me.dgwMail.ReadOnly = True
        Me.dgwMail.RowHeadersVisible = False
        Me.dgwMail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwMail.Size = New System.Drawing.Size(353, 179)
        Me.dgwMail.TabIndex = 8
        '
        'Indirizzo
        '
        Me.Indirizzo.HeaderText = "Indirizzo"
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.ReadOnly = True
        Me.Indirizzo.Width = 150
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
        Me.GroupBox1.Controls.Add(Me.tbDominio)
        Me.GroupBox1.Controls.Add(Me.tbPassword)
        Me.GroupBox1.Controls.Add(Me.tbUtente)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cbAbAut)
        Me.GroupBox1.Controls.Add(Me.nudPort)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.tbSMTP)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbIndMitt)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(166, 310)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Info Server"
        '
        'tbDominio
        '
        Me.tbDominio.Location = New System.Drawing.Point(9, 273)
        Me.tbDominio.Name = "tbDominio"
        Me.tbDominio.Size = New System.Drawing.Size(140, 20)
        Me.tbDominio.TabIndex = 6
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(9, 234)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.Size = New System.Drawing.Size(140, 20)
        Me.tbPassword.TabIndex = 5
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'tbUtente
        '
        Me.tbUtente.Location = New System.Drawing.Point(9, 195)
        Me.tbUtente.Name = "tbUtente"
        Me.tbUtente.Size = New System.Drawing.Size(140, 20)
        Me.tbUtente.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 257)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Dominio:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 218)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Password:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Nome Utente:"
        '
        'cbAbAut
        '
        Me.cbAbAut.AutoSize = True
        Me.cbAbAut.Location = New System.Drawing.Point(9, 155)
        Me.cbAbAut.Name = "cbAbAut"
        Me.cbAbAut.Size = New System.Drawing.Size(127, 17)
        Me.cbAbAut.TabIndex = 3
        Me.cbAbAut.Text = "Abilita Autenticazione"
        Me.cbAbAut.UseVisualStyleBackColor = True
        '
        'nudPort
        '
        Me.nudPort.Location = New System.Drawing.Point(9, 114)
        Me.nudPort.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPort.Name = "nudPort"
        Me.nudPort.Size = New System.Drawing.Size(71, 20)
        Me.nudPort.TabIndex = 2
        Me.nudPort.Value = New Decimal(New Integer() {25, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Porta:"
        '
        'tbSMTP
        '
        Me.tbSMTP.Location = New System.Drawing.Point(9, 75)
        Me.tbSMTP.MaxLength = 200
        Me.tbSMTP.Name = "tbSMTP"
        Me.tbSMTP.Size = New System.Drawing.Size(140, 20)
        Me.tbSMTP.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Server SMTP:"
        '
        'tbIndMitt
        '
        Me.tbIndMitt.Location = New System.Drawing.Point(9, 35)
        Me.tbIndMitt.MaxLength = 200
        Me.tbIndMitt.Name = "tbIndMitt"
        Me.tbIndMitt.Size = New System.Drawing.Size(140, 20)
        Me.tbIndMitt.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Indirizzo Mittente:"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.tbStForDL)
        Me.GroupBox4.Controls.Add(Me.lStForDL)
        Me.GroupBox4.Controls.Add(Me.tbStForRt)
        Me.GroupBox4.Controls.Add(Me.lStForRT)
        Me.GroupBox4.Controls.Add(Me.tbStSogg)
        Me.GroupBox4.Controls.Add(Me.lStOgg)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 368)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(548, 76)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Personalizza Mail Stato del Sistema"
        '
        'tbStForDL
        '
        Me.tbStForDL.Location = New System.Drawing.Point(366, 46)
        Me.tbStForDL.MaxLength = 100
        Me.tbStForDL.Name = "tbStForDL"
        Me.tbStForDL.Size = New System.Drawing.Size(175, 20)
        Me.tbStForDL.TabIndex = 13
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
        Me.tbStForRt.Location = New System.Drawing.Point(82, 45)
        Me.tbStForRt.MaxLength = 100
        Me.tbStForRt.Name = "tbStForRt"
        Me.tbStForRt.Size = New System.Drawing.Size(176, 20)
        Me.tbStForRt.TabIndex = 12
        '
        'lStForRT
        '
        Me.lStForRT.Location = New System.Drawing.Point(6, 49)
        Me.lStForRT.Name = "lStForRT"
        Me.lStForRT.Size = New System.Drawing.Size(70, 13)
        Me.lStForRT.TabIndex = 5
        Me.lStForRT.Text = "Formato RT:"
        Me.lStForRT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbStSogg
        '
        Me.tbStSogg.Location = New System.Drawing.Point(82, 19)
        Me.tbStSogg.MaxLength = 50
        Me.tbStSogg.Name = "tbStSogg"
        Me.tbStSogg.Size = New System.Drawing.Size(278, 20)
        Me.tbStSogg.TabIndex = 11
        '
        'lStOgg
        '
        Me.lStOgg.Location = New System.Drawing.Point(6, 22)
        Me.lStOgg.Name = "lStOgg"
        Me.lStOgg.Size = New System.Drawing.Size(70, 13)
        Me.lStOgg.TabIndex = 4
        Me.lStOgg.Text = "Oggetto Mail:"
        Me.lStOgg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fMailConf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(572, 476)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CopiaVisible = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MenuText = "Mailing List"
        Me.Name = "fMailConf"
        Me.Text = "Configurazione Mail"
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox3, 0)
        Me.Controls.SetChildIndex(Me.GroupBox4, 0)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.dgwMail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents tbSoggetto As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dgwMail As System.Windows.Forms.DataGridView
    Friend WithEvents Indirizzo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbSMTP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbIndMitt As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbAbilitaOrario As System.Windows.Forms.CheckBox
    Friend WithEvents nudPort As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbAbAut As System.Windows.Forms.CheckBox
    Friend WithEvents tbDominio As System.Windows.Forms.TextBox
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents tbUtente As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbBody As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents tbStForRt As System.Windows.Forms.TextBox
    Friend WithEvents lStForRT As System.Windows.Forms.Label
    Friend WithEvents tbStSogg As System.Windows.Forms.TextBox
    Friend WithEvents lStOgg As System.Windows.Forms.Label
    Friend WithEvents tbStForDL As System.Windows.Forms.TextBox
    Friend WithEvents lStForDL As System.Windows.Forms.Label

End Class
