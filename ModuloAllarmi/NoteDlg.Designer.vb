<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lAllarme = New System.Windows.Forms.Label
        Me.lNote = New System.Windows.Forms.Label
        Me.tNote = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lAllarme
        '
        Me.lAllarme.Location = New System.Drawing.Point(12, 9)
        Me.lAllarme.Name = "lAllarme"
        Me.lAllarme.Size = New System.Drawing.Size(360, 20)
        Me.lAllarme.TabIndex = 0
        '
        'lNote
        '
        Me.lNote.Location = New System.Drawing.Point(12, 32)
        Me.lNote.Name = "lNote"
        Me.lNote.Size = New System.Drawing.Size(360, 16)
        Me.lNote.TabIndex = 1
        Me.lNote.Text = "Note:"
        '
        'tNote
        '
        Me.tNote.Location = New System.Drawing.Point(12, 51)
        Me.tNote.MaxLength = 200
        Me.tNote.Multiline = True
        Me.tNote.Name = "tNote"
        Me.tNote.Size = New System.Drawing.Size(360, 80)
        Me.tNote.TabIndex = 2
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(216, 140)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(297, 140)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Annulla"
        '
        'NoteDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(384, 175)
        Me.Controls.Add(Me.lAllarme)
        Me.Controls.Add(Me.lNote)
        Me.Controls.Add(Me.tNote)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NoteDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Note di accettazione"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lAllarme As System.Windows.Forms.Label
    Friend WithEvents lNote As System.Windows.Forms.Label
    Friend WithEvents tNote As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
