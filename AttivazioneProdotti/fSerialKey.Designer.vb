<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSerialKey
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSerialKey))
        Me.bAnnulla = New System.Windows.Forms.Button
        Me.bAvanti = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbSK = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.bIndietro = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bAnnulla
        '
        Me.bAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAnnulla.Location = New System.Drawing.Point(12, 250)
        Me.bAnnulla.Name = "bAnnulla"
        Me.bAnnulla.Size = New System.Drawing.Size(75, 23)
        Me.bAnnulla.TabIndex = 6
        Me.bAnnulla.Text = "Annulla"
        Me.bAnnulla.UseVisualStyleBackColor = True
        '
        'bAvanti
        '
        Me.bAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAvanti.Location = New System.Drawing.Point(409, 250)
        Me.bAvanti.Name = "bAvanti"
        Me.bAvanti.Size = New System.Drawing.Size(75, 23)
        Me.bAvanti.TabIndex = 5
        Me.bAvanti.Text = "Avanti"
        Me.bAvanti.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(133, 132)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Inserire la Serial Key: "
        '
        'tbSK
        '
        Me.tbSK.Location = New System.Drawing.Point(136, 148)
        Me.tbSK.Name = "tbSK"
        Me.tbSK.Size = New System.Drawing.Size(229, 20)
        Me.tbSK.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AttivazioneProdotti.My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(496, 67)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'bIndietro
        '
        Me.bIndietro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bIndietro.Location = New System.Drawing.Point(328, 250)
        Me.bIndietro.Name = "bIndietro"
        Me.bIndietro.Size = New System.Drawing.Size(75, 23)
        Me.bIndietro.TabIndex = 14
        Me.bIndietro.Text = "Indietro"
        Me.bIndietro.UseVisualStyleBackColor = True
        '
        'fSerialKey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.bIndietro)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.tbSK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bAnnulla)
        Me.Controls.Add(Me.bAvanti)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fSerialKey"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bAnnulla As System.Windows.Forms.Button
    Friend WithEvents bAvanti As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbSK As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bIndietro As System.Windows.Forms.Button
End Class
