<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fTacitaSonoro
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
    'Può essere modificata in Progettazione.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fTacitaSonoro))
        Me.bTacita = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'bTacita
        '
        Me.bTacita.BackColor = System.Drawing.Color.White
        Me.bTacita.Location = New System.Drawing.Point(75, 25)
        Me.bTacita.Name = "bTacita"
        Me.bTacita.Size = New System.Drawing.Size(75, 23)
        Me.bTacita.TabIndex = 0
        Me.bTacita.Text = "Tacita"
        Me.bTacita.UseVisualStyleBackColor = False
        '
        'fTacitaSonoro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.ClientSize = New System.Drawing.Size(217, 79)
        Me.ControlBox = False
        Me.Controls.Add(Me.bTacita)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fTacitaSonoro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Allarme Sonoro"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bTacita As System.Windows.Forms.Button
End Class
