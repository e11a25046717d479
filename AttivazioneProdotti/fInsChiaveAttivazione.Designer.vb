<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fInsChiaveAttivazione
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fInsChiaveAttivazione))
        Me.bAnnulla = New System.Windows.Forms.Button
        Me.bAvanti = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lInfo = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbKey1 = New System.Windows.Forms.TextBox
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
        Me.bAnnulla.TabIndex = 4
        Me.bAnnulla.Text = "Annulla"
        Me.bAnnulla.UseVisualStyleBackColor = True
        '
        'bAvanti
        '
        Me.bAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAvanti.Location = New System.Drawing.Point(409, 250)
        Me.bAvanti.Name = "bAvanti"
        Me.bAvanti.Size = New System.Drawing.Size(75, 23)
        Me.bAvanti.TabIndex = 6
        Me.bAvanti.Text = "Attiva"
        Me.bAvanti.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AttivazioneProdotti.My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(496, 67)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'lInfo
        '
        Me.lInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lInfo.Location = New System.Drawing.Point(13, 88)
        Me.lInfo.Name = "lInfo"
        Me.lInfo.Size = New System.Drawing.Size(471, 52)
        Me.lInfo.TabIndex = 13
        Me.lInfo.Text = "L'attivazione di questo prodotto è già stata effettuata"
        Me.lInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(90, 154)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Chiave di Attivazione:"
        '
        'tbKey1
        '
        Me.tbKey1.Location = New System.Drawing.Point(93, 170)
        Me.tbKey1.Name = "tbKey1"
        Me.tbKey1.Size = New System.Drawing.Size(310, 20)
        Me.tbKey1.TabIndex = 0
        '
        'bIndietro
        '
        Me.bIndietro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bIndietro.Location = New System.Drawing.Point(328, 250)
        Me.bIndietro.Name = "bIndietro"
        Me.bIndietro.Size = New System.Drawing.Size(75, 23)
        Me.bIndietro.TabIndex = 5
        Me.bIndietro.Text = "Indietro"
        Me.bIndietro.UseVisualStyleBackColor = True
        '
        'fInsChiaveAttivazione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.bIndietro)
        Me.Controls.Add(Me.tbKey1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.bAnnulla)
        Me.Controls.Add(Me.bAvanti)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fInsChiaveAttivazione"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bAnnulla As System.Windows.Forms.Button
    Friend WithEvents bAvanti As System.Windows.Forms.Button
    Friend WithEvents lInfo As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbKey1 As System.Windows.Forms.TextBox
    Friend WithEvents bIndietro As System.Windows.Forms.Button

End Class
