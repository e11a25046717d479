<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fImmagine
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbImmagine = New System.Windows.Forms.PictureBox
        Me.lErrore = New System.Windows.Forms.Label
        Me.SuspendLayout()
        'pbImmagine
        Me.pbImmagine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbImmagine.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbImmagine.BackColor = System.Drawing.Color.White
        Me.pbImmagine.Name = "pbImmagine"
        'lErrore
        Me.lErrore.Dock = System.Windows.Forms.DockStyle.Top
        Me.lErrore.AutoSize = False
        Me.lErrore.Size = New System.Drawing.Size(600, 40)
        Me.lErrore.Visible = False
        Me.lErrore.Name = "lErrore"
        '
        'fImmagine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 450)
        Me.Controls.Add(Me.pbImmagine)
        Me.Controls.Add(Me.lErrore)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "fImmagine"
        Me.Text = "Immagine"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents pbImmagine As System.Windows.Forms.PictureBox
    Friend WithEvents lErrore As System.Windows.Forms.Label
End Class
