<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDatiAzienda
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDatiAzienda))
        Me.bAnnulla = New System.Windows.Forms.Button()
        Me.bAvanti = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbNome = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbAzienda = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.bIndietro = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bAnnulla
        '
        Me.bAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAnnulla.Location = New System.Drawing.Point(12, 250)
        Me.bAnnulla.Name = "bAnnulla"
        Me.bAnnulla.Size = New System.Drawing.Size(75, 23)
        Me.bAnnulla.TabIndex = 3
        Me.bAnnulla.Text = "Annulla"
        Me.bAnnulla.UseVisualStyleBackColor = True
        '
        'bAvanti
        '
        Me.bAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAvanti.Location = New System.Drawing.Point(409, 250)
        Me.bAvanti.Name = "bAvanti"
        Me.bAvanti.Size = New System.Drawing.Size(75, 23)
        Me.bAvanti.TabIndex = 4
        Me.bAvanti.Text = "Attiva"
        Me.bAvanti.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(108, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Registrazione Dati:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(150, 127)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Nome:"
        '
        'tbNome
        '
        Me.tbNome.Location = New System.Drawing.Point(153, 143)
        Me.tbNome.MaxLength = 200
        Me.tbNome.Name = "tbNome"
        Me.tbNome.Size = New System.Drawing.Size(201, 20)
        Me.tbNome.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(150, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Azienda:"
        '
        'tbAzienda
        '
        Me.tbAzienda.Location = New System.Drawing.Point(153, 192)
        Me.tbAzienda.MaxLength = 200
        Me.tbAzienda.Name = "tbAzienda"
        Me.tbAzienda.Size = New System.Drawing.Size(201, 20)
        Me.tbAzienda.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(496, 67)
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'bIndietro
        '
        Me.bIndietro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bIndietro.Location = New System.Drawing.Point(328, 250)
        Me.bIndietro.Name = "bIndietro"
        Me.bIndietro.Size = New System.Drawing.Size(75, 23)
        Me.bIndietro.TabIndex = 13
        Me.bIndietro.Text = "Indietro"
        Me.bIndietro.UseVisualStyleBackColor = True
        '
        'fDatiAzienda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.bIndietro)
        Me.Controls.Add(Me.tbAzienda)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbNome)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bAnnulla)
        Me.Controls.Add(Me.bAvanti)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fDatiAzienda"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bAnnulla As System.Windows.Forms.Button
    Friend WithEvents bAvanti As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbNome As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbAzienda As System.Windows.Forms.TextBox
    Friend WithEvents bIndietro As System.Windows.Forms.Button
End Class
