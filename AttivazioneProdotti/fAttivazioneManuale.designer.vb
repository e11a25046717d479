<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAttivazioneManuale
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAttivazioneManuale))
        Me.besci = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbPA4 = New System.Windows.Forms.TextBox()
        Me.tbPA3 = New System.Windows.Forms.TextBox()
        Me.tbPA2 = New System.Windows.Forms.TextBox()
        Me.bControlla = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.bAK = New System.Windows.Forms.Button()
        Me.tbPA1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbSK = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.bReg = New System.Windows.Forms.Button()
        Me.tbAzienda = New System.Windows.Forms.TextBox()
        Me.tbNome = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lAK = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'besci
        '
        Me.besci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.besci.Location = New System.Drawing.Point(296, 402)
        Me.besci.Name = "besci"
        Me.besci.Size = New System.Drawing.Size(75, 23)
        Me.besci.TabIndex = 10
        Me.besci.Text = "Esci"
        Me.besci.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lAK)
        Me.GroupBox1.Controls.Add(Me.tbPA4)
        Me.GroupBox1.Controls.Add(Me.tbPA3)
        Me.GroupBox1.Controls.Add(Me.tbPA2)
        Me.GroupBox1.Controls.Add(Me.bControlla)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.bAK)
        Me.GroupBox1.Controls.Add(Me.tbPA1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbSK)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(359, 239)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dati Attivazione"
        '
        'tbPA4
        '
        Me.tbPA4.Location = New System.Drawing.Point(284, 66)
        Me.tbPA4.MaxLength = 5
        Me.tbPA4.Name = "tbPA4"
        Me.tbPA4.Size = New System.Drawing.Size(44, 20)
        Me.tbPA4.TabIndex = 4
        '
        'tbPA3
        '
        Me.tbPA3.Location = New System.Drawing.Point(234, 66)
        Me.tbPA3.MaxLength = 5
        Me.tbPA3.Name = "tbPA3"
        Me.tbPA3.Size = New System.Drawing.Size(44, 20)
        Me.tbPA3.TabIndex = 3
        '
        'tbPA2
        '
        Me.tbPA2.Location = New System.Drawing.Point(184, 66)
        Me.tbPA2.MaxLength = 5
        Me.tbPA2.Name = "tbPA2"
        Me.tbPA2.Size = New System.Drawing.Size(44, 20)
        Me.tbPA2.TabIndex = 2
        '
        'bControlla
        '
        Me.bControlla.Location = New System.Drawing.Point(9, 105)
        Me.bControlla.Name = "bControlla"
        Me.bControlla.Size = New System.Drawing.Size(153, 23)
        Me.bControlla.TabIndex = 5
        Me.bControlla.Text = "Controlla Dati"
        Me.bControlla.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Chiave di Attivazione:"
        '
        'bAK
        '
        Me.bAK.Location = New System.Drawing.Point(190, 105)
        Me.bAK.Name = "bAK"
        Me.bAK.Size = New System.Drawing.Size(155, 23)
        Me.bAK.TabIndex = 6
        Me.bAK.Text = "Calcola Chiave Di Attivazione"
        Me.bAK.UseVisualStyleBackColor = True
        '
        'tbPA1
        '
        Me.tbPA1.Location = New System.Drawing.Point(134, 66)
        Me.tbPA1.MaxLength = 5
        Me.tbPA1.Name = "tbPA1"
        Me.tbPA1.Size = New System.Drawing.Size(44, 20)
        Me.tbPA1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Password di Attivazione:"
        '
        'tbSK
        '
        Me.tbSK.Location = New System.Drawing.Point(134, 31)
        Me.tbSK.Name = "tbSK"
        Me.tbSK.Size = New System.Drawing.Size(198, 20)
        Me.tbSK.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(71, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Serial Key:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.bReg)
        Me.GroupBox2.Controls.Add(Me.tbAzienda)
        Me.GroupBox2.Controls.Add(Me.tbNome)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 257)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(359, 139)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dati Registrazione"
        '
        'bReg
        '
        Me.bReg.Location = New System.Drawing.Point(215, 107)
        Me.bReg.Name = "bReg"
        Me.bReg.Size = New System.Drawing.Size(117, 23)
        Me.bReg.TabIndex = 9
        Me.bReg.Text = "Registra Attivazione"
        Me.bReg.UseVisualStyleBackColor = True
        '
        'tbAzienda
        '
        Me.tbAzienda.Location = New System.Drawing.Point(73, 71)
        Me.tbAzienda.MaxLength = 200
        Me.tbAzienda.Name = "tbAzienda"
        Me.tbAzienda.Size = New System.Drawing.Size(259, 20)
        Me.tbAzienda.TabIndex = 8
        '
        'tbNome
        '
        Me.tbNome.Location = New System.Drawing.Point(73, 35)
        Me.tbNome.MaxLength = 200
        Me.tbNome.Name = "tbNome"
        Me.tbNome.Size = New System.Drawing.Size(259, 20)
        Me.tbNome.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Azienda:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Nome:"
        '
        'lAK
        '
        Me.lAK.Location = New System.Drawing.Point(9, 154)
        Me.lAK.Multiline = True
        Me.lAK.Name = "lAK"
        Me.lAK.ReadOnly = True
        Me.lAK.Size = New System.Drawing.Size(336, 78)
        Me.lAK.TabIndex = 11
        '
        'fAttivazioneManuale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(383, 437)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.besci)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fAttivazioneManuale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents besci As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents bAK As System.Windows.Forms.Button
    Friend WithEvents tbPA1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbSK As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents bReg As System.Windows.Forms.Button
    Friend WithEvents tbAzienda As System.Windows.Forms.TextBox
    Friend WithEvents tbNome As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents bControlla As System.Windows.Forms.Button
    Friend WithEvents tbPA4 As System.Windows.Forms.TextBox
    Friend WithEvents tbPA3 As System.Windows.Forms.TextBox
    Friend WithEvents tbPA2 As System.Windows.Forms.TextBox
    Friend WithEvents lAK As System.Windows.Forms.TextBox
End Class
