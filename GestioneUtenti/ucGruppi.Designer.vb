<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucGruppi
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Me.gbGruppi = New System.Windows.Forms.GroupBox
        Me.bElimina = New System.Windows.Forms.Button
        Me.bAggiungi = New System.Windows.Forms.Button
        Me.cbGruppi = New System.Windows.Forms.ComboBox
        Me.lbGruppi = New System.Windows.Forms.ListBox
        Me.gbGruppi.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbGruppi
        '
        Me.gbGruppi.Controls.Add(Me.bElimina)
        Me.gbGruppi.Controls.Add(Me.bAggiungi)
        Me.gbGruppi.Controls.Add(Me.cbGruppi)
        Me.gbGruppi.Controls.Add(Me.lbGruppi)
        Me.gbGruppi.Location = New System.Drawing.Point(0, 0)
        Me.gbGruppi.Name = "gbGruppi"
        Me.gbGruppi.Size = New System.Drawing.Size(290, 164)
        Me.gbGruppi.TabIndex = 14
        Me.gbGruppi.TabStop = False
        Me.gbGruppi.Text = "Gruppi"
        '
        'bElimina
        '
        Me.bElimina.Location = New System.Drawing.Point(215, 51)
        Me.bElimina.Name = "bElimina"
        Me.bElimina.Size = New System.Drawing.Size(69, 23)
        Me.bElimina.TabIndex = 3
        Me.bElimina.Text = "Elimina"
        Me.bElimina.UseVisualStyleBackColor = True
        '
        'bAggiungi
        '
        Me.bAggiungi.Location = New System.Drawing.Point(214, 21)
        Me.bAggiungi.Name = "bAggiungi"
        Me.bAggiungi.Size = New System.Drawing.Size(70, 23)
        Me.bAggiungi.TabIndex = 2
        Me.bAggiungi.Text = "Aggiungi"
        Me.bAggiungi.UseVisualStyleBackColor = True
        '
        'cbGruppi
        '
        Me.cbGruppi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGruppi.FormattingEnabled = True
        Me.cbGruppi.Location = New System.Drawing.Point(7, 23)
        Me.cbGruppi.Name = "cbGruppi"
        Me.cbGruppi.Size = New System.Drawing.Size(201, 21)
        Me.cbGruppi.TabIndex = 1
        '
        'lbGruppi
        '
        Me.lbGruppi.FormattingEnabled = True
        Me.lbGruppi.Location = New System.Drawing.Point(6, 50)
        Me.lbGruppi.Name = "lbGruppi"
        Me.lbGruppi.Size = New System.Drawing.Size(202, 108)
        Me.lbGruppi.TabIndex = 0
        '
        'ucGruppi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbGruppi)
        Me.Name = "ucGruppi"
        Me.Size = New System.Drawing.Size(290, 164)
        Me.gbGruppi.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbGruppi As System.Windows.Forms.GroupBox
    Friend WithEvents bElimina As System.Windows.Forms.Button
    Friend WithEvents bAggiungi As System.Windows.Forms.Button
    Friend WithEvents cbGruppi As System.Windows.Forms.ComboBox
    Friend WithEvents lbGruppi As System.Windows.Forms.ListBox

End Class
