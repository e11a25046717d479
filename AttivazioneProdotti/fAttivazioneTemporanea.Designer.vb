<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAttivazioneTemporanea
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAttivazioneTemporanea))
        Me.lInfo = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.bAttiva = New System.Windows.Forms.Button()
        Me.bEsci = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lInfo
        '
        Me.lInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lInfo.Location = New System.Drawing.Point(12, 110)
        Me.lInfo.Name = "lInfo"
        Me.lInfo.Size = New System.Drawing.Size(471, 44)
        Me.lInfo.TabIndex = 1
        Me.lInfo.Text = "L'attivazione di questo prodotto è già stata effettuata"
        Me.lInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Setup_Ralravik_Engineering_Banner
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(497, 69)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'bAttiva
        '
        Me.bAttiva.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bAttiva.Location = New System.Drawing.Point(371, 250)
        Me.bAttiva.Name = "bAttiva"
        Me.bAttiva.Size = New System.Drawing.Size(113, 23)
        Me.bAttiva.TabIndex = 6
        Me.bAttiva.Text = "Cambia Licenza"
        Me.bAttiva.UseVisualStyleBackColor = True
        '
        'bEsci
        '
        Me.bEsci.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bEsci.Location = New System.Drawing.Point(16, 250)
        Me.bEsci.Name = "bEsci"
        Me.bEsci.Size = New System.Drawing.Size(75, 23)
        Me.bEsci.TabIndex = 5
        Me.bEsci.Text = "Esci"
        Me.bEsci.UseVisualStyleBackColor = True
        '
        'fAttivazioneTemporanea
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 285)
        Me.Controls.Add(Me.bAttiva)
        Me.Controls.Add(Me.bEsci)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lInfo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(504, 319)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(504, 319)
        Me.Name = "fAttivazioneTemporanea"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Attivazione Prodotto"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lInfo As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bAttiva As System.Windows.Forms.Button
    Friend WithEvents bEsci As System.Windows.Forms.Button
End Class
