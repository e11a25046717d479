<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSceltaAttivazione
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSceltaAttivazione))
        Me.rbInt = New System.Windows.Forms.RadioButton()
        Me.rbTel = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bAvanti = New System.Windows.Forms.Button()
        Me.bAnnulla = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbInt
        '
        Me.rbInt.AutoSize = True
        Me.rbInt.Checked = True
        Me.rbInt.Location = New System.Drawing.Point(162, 153)
        Me.rbInt.Name = "rbInt"
        Me.rbInt.Size = New System.Drawing.Size(191, 17)
        Me.rbInt.TabIndex = 0
        Me.rbInt.TabStop = True
        Me.rbInt.Text = "Attivazione via internet (consigliato)"
        Me.rbInt.UseVisualStyleBackColor = True
        '
        'rbTel
        '
        Me.rbTel.AutoSize = True
        Me.rbTel.Location = New System.Drawing.Point(162, 176)
        Me.rbTel.Name = "rbTel"
        Me.rbTel.Size = New System.Drawing.Size(126, 17)
        Me.rbTel.TabIndex = 1
        Me.rbTel.Text = "Attivazione telefonica"
        Me.rbTel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(122, 122)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Scegli come attivare il prodotto:"
        '
        'bAvanti
        '
        Me.bAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAvanti.Location = New System.Drawing.Point(409, 250)
        Me.bAvanti.Name = "bAvanti"
        Me.bAvanti.Size = New System.Drawing.Size(75, 23)
        Me.bAvanti.TabIndex = 3
        Me.bAvanti.Text = "Avanti"
        Me.bAvanti.UseVisualStyleBackColor = True
        '
        'bAnnulla
        '
        Me.bAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAnnulla.Location = New System.Drawing.Point(328, 250)
        Me.bAnnulla.Name = "bAnnulla"
        Me.bAnnulla.Size = New System.Drawing.Size(75, 23)
        Me.bAnnulla.TabIndex = 4
        Me.bAnnulla.Text = "Annulla"
        Me.bAnnulla.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AttivazioneProdotti.My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(496, 67)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'fSceltaAttivazione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.bAnnulla)
        Me.Controls.Add(Me.bAvanti)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rbTel)
        Me.Controls.Add(Me.rbInt)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fSceltaAttivazione"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbInt As System.Windows.Forms.RadioButton
    Friend WithEvents rbTel As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bAvanti As System.Windows.Forms.Button
    Friend WithEvents bAnnulla As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
