<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyInfo
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lProdotto = New System.Windows.Forms.Label
        Me.lVersione = New System.Windows.Forms.Label
        Me.lCopyright = New System.Windows.Forms.Label
        Me.lSocieta = New System.Windows.Forms.Label
        Me.tbDescrizione = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        'lProdotto
        Me.lProdotto.AutoSize = True
        Me.lProdotto.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lProdotto.Location = New System.Drawing.Point(12, 12)
        Me.lProdotto.Name = "lProdotto"
        'lVersione
        Me.lVersione.AutoSize = True
        Me.lVersione.Location = New System.Drawing.Point(12, 40)
        Me.lVersione.Name = "lVersione"
        'lCopyright
        Me.lCopyright.AutoSize = True
        Me.lCopyright.Location = New System.Drawing.Point(12, 62)
        Me.lCopyright.Name = "lCopyright"
        'lSocieta
        Me.lSocieta.AutoSize = True
        Me.lSocieta.Location = New System.Drawing.Point(12, 84)
        Me.lSocieta.Name = "lSocieta"
        'tbDescrizione
        Me.tbDescrizione.Location = New System.Drawing.Point(12, 108)
        Me.tbDescrizione.Multiline = True
        Me.tbDescrizione.ReadOnly = True
        Me.tbDescrizione.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbDescrizione.Size = New System.Drawing.Size(360, 90)
        Me.tbDescrizione.TabStop = False
        Me.tbDescrizione.Name = "tbDescrizione"
        'OK_Button
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK_Button.Location = New System.Drawing.Point(297, 208)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Name = "OK_Button"
        '
        'MyInfo
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 243)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lProdotto, Me.lVersione, Me.lCopyright, Me.lSocieta, Me.tbDescrizione, Me.OK_Button})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "MyInfo"
        Me.Text = "Informazioni"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lProdotto As System.Windows.Forms.Label
    Friend WithEvents lVersione As System.Windows.Forms.Label
    Friend WithEvents lCopyright As System.Windows.Forms.Label
    Friend WithEvents lSocieta As System.Windows.Forms.Label
    Friend WithEvents tbDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
End Class
