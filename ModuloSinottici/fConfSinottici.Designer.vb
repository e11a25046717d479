<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfSinottici
    Inherits ClassiBase.fCollPlus

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgwSinottici = New System.Windows.Forms.DataGridView
        Me.colDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colImmagine = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colElementi = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgwSinottici, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwSinottici
        Me.dgwSinottici.AllowUserToAddRows = False
        Me.dgwSinottici.AllowUserToDeleteRows = False
        Me.dgwSinottici.RowHeadersVisible = False
        Me.dgwSinottici.Location = New System.Drawing.Point(8, 52)
        Me.dgwSinottici.Size = New System.Drawing.Size(655, 330)
        Me.dgwSinottici.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDescrizione, Me.colImmagine, Me.colElementi})
        Me.dgwSinottici.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwSinottici.ReadOnly = True
        Me.dgwSinottici.MultiSelect = False
        Me.dgwSinottici.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwSinottici.BackgroundColor = System.Drawing.Color.White
        Me.dgwSinottici.Name = "dgwSinottici"
        'colDescrizione
        Me.colDescrizione.HeaderText = "Sinottico"
        Me.colDescrizione.Name = "colDescrizione"
        Me.colDescrizione.Width = 220
        'colImmagine
        Me.colImmagine.HeaderText = "Immagine"
        Me.colImmagine.Name = "colImmagine"
        Me.colImmagine.Width = 250
        'colElementi
        Me.colElementi.HeaderText = "Elementi"
        Me.colElementi.Name = "colElementi"
        Me.colElementi.Width = 80
        '
        'fConfSinottici
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 408)
        Me.Controls.Add(Me.dgwSinottici)
        Me.CopiaVisible = True
        Me.MenuText = "Sinottici"
        Me.Name = "fConfSinottici"
        Me.Text = "Configurazione Sinottici"
        CType(Me.dgwSinottici, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents dgwSinottici As System.Windows.Forms.DataGridView
    Friend WithEvents colDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colImmagine As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colElementi As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
