<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fModificheDlg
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lMessaggio = New System.Windows.Forms.Label
        Me.bSalva = New System.Windows.Forms.Button
        Me.bRicarica = New System.Windows.Forms.Button
        Me.bAnnulla = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lMessaggio
        '
        Me.lMessaggio.Location = New System.Drawing.Point(12, 12)
        Me.lMessaggio.Name = "lMessaggio"
        Me.lMessaggio.Size = New System.Drawing.Size(318, 60)
        Me.lMessaggio.TabIndex = 0
        Me.lMessaggio.Text = "I dati sono stati modificati da un altro utente dopo il caricamento. Salvare comunque le modifiche o ricaricare i dati?"
        '
        'bSalva
        '
        Me.bSalva.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bSalva.Location = New System.Drawing.Point(93, 84)
        Me.bSalva.Name = "bSalva"
        Me.bSalva.Size = New System.Drawing.Size(75, 23)
        Me.bSalva.TabIndex = 1
        Me.bSalva.Text = "Salva"
        '
        'bRicarica
        '
        Me.bRicarica.DialogResult = System.Windows.Forms.DialogResult.No
        Me.bRicarica.Location = New System.Drawing.Point(174, 84)
        Me.bRicarica.Name = "bRicarica"
        Me.bRicarica.Size = New System.Drawing.Size(75, 23)
        Me.bRicarica.TabIndex = 2
        Me.bRicarica.Text = "Ricarica"
        '
        'bAnnulla
        '
        Me.bAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bAnnulla.Location = New System.Drawing.Point(255, 84)
        Me.bAnnulla.Name = "bAnnulla"
        Me.bAnnulla.Size = New System.Drawing.Size(75, 23)
        Me.bAnnulla.TabIndex = 3
        Me.bAnnulla.Text = "Annulla"
        '
        'fModificheDlg
        '
        Me.AcceptButton = Me.bSalva
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bAnnulla
        Me.ClientSize = New System.Drawing.Size(342, 119)
        Me.Controls.Add(Me.lMessaggio)
        Me.Controls.Add(Me.bSalva)
        Me.Controls.Add(Me.bRicarica)
        Me.Controls.Add(Me.bAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fModificheDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dati modificati"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lMessaggio As System.Windows.Forms.Label
    Friend WithEvents bSalva As System.Windows.Forms.Button
    Friend WithEvents bRicarica As System.Windows.Forms.Button
    Friend WithEvents bAnnulla As System.Windows.Forms.Button

End Class
