<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fFine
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fFine))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.bFine = New System.Windows.Forms.Button
        Me.lInfo = New System.Windows.Forms.Label
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(496, 67)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'bFine
        '
        Me.bFine.Location = New System.Drawing.Point(409, 250)
        Me.bFine.Name = "bFine"
        Me.bFine.Size = New System.Drawing.Size(75, 23)
        Me.bFine.TabIndex = 10
        Me.bFine.Text = "Fine"
        Me.bFine.UseVisualStyleBackColor = True
        '
        'lInfo
        '
        Me.lInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lInfo.Location = New System.Drawing.Point(13, 129)
        Me.lInfo.Name = "lInfo"
        Me.lInfo.Size = New System.Drawing.Size(471, 55)
        Me.lInfo.TabIndex = 11
        Me.lInfo.Text = "L'attivazione di questo prodotto è già stata effettuata"
        Me.lInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fFine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.lInfo)
        Me.Controls.Add(Me.bFine)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fFine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bFine As System.Windows.Forms.Button
    Friend WithEvents lInfo As System.Windows.Forms.Label
End Class
