<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAllarmiDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgwAllarmi = New System.Windows.Forms.DataGridView
        Me.colSlot = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSoglia = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colRitardo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCriticita = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAtt1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUsc1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAtt2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUsc2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.bChiudi = New System.Windows.Forms.Button
        CType(Me.dgwAllarmi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwAllarmi
        Me.dgwAllarmi.AllowUserToAddRows = False
        Me.dgwAllarmi.AllowUserToDeleteRows = False
        Me.dgwAllarmi.RowHeadersVisible = False
        Me.dgwAllarmi.Location = New System.Drawing.Point(8, 8)
        Me.dgwAllarmi.Size = New System.Drawing.Size(664, 170)
        Me.dgwAllarmi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSlot, Me.colTipo, Me.colSoglia, Me.colRitardo, Me.colCriticita, Me.colAtt1, Me.colUsc1, Me.colAtt2, Me.colUsc2})
        Me.dgwAllarmi.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwAllarmi.ReadOnly = True
        Me.dgwAllarmi.BackgroundColor = System.Drawing.Color.White
        Me.dgwAllarmi.Name = "dgwAllarmi"
        'colSlot
        Me.colSlot.HeaderText = "N."
        Me.colSlot.Name = "colSlot"
        Me.colSlot.Width = 30
        'colTipo
        Me.colTipo.HeaderText = "Allarme"
        Me.colTipo.Name = "colTipo"
        Me.colTipo.Width = 60
        'colSoglia
        Me.colSoglia.HeaderText = "Soglia"
        Me.colSoglia.Name = "colSoglia"
        Me.colSoglia.Width = 60
        'colRitardo
        Me.colRitardo.HeaderText = "Ritardo (s)"
        Me.colRitardo.Name = "colRitardo"
        Me.colRitardo.Width = 60
        'colCriticita
        Me.colCriticita.HeaderText = "Criticità"
        Me.colCriticita.Name = "colCriticita"
        Me.colCriticita.Width = 90
        'colAtt1
        Me.colAtt1.HeaderText = "Azione 1"
        Me.colAtt1.Name = "colAtt1"
        Me.colAtt1.Width = 90
        'colUsc1
        Me.colUsc1.HeaderText = "Uscita 1"
        Me.colUsc1.Name = "colUsc1"
        Me.colUsc1.Width = 70
        'colAtt2
        Me.colAtt2.HeaderText = "Azione 2"
        Me.colAtt2.Name = "colAtt2"
        Me.colAtt2.Width = 90
        'colUsc2
        Me.colUsc2.HeaderText = "Uscita 2"
        Me.colUsc2.Name = "colUsc2"
        Me.colUsc2.Width = 70
        'bChiudi
        Me.bChiudi.Location = New System.Drawing.Point(597, 186)
        Me.bChiudi.Size = New System.Drawing.Size(75, 23)
        Me.bChiudi.Text = "Chiudi"
        Me.bChiudi.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.bChiudi.Name = "bChiudi"
        '
        'fAllarmiDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 217)
        Me.Controls.Add(Me.dgwAllarmi)
        Me.Controls.Add(Me.bChiudi)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "fAllarmiDlg"
        Me.Text = "Allarmi"
        CType(Me.dgwAllarmi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents dgwAllarmi As System.Windows.Forms.DataGridView
    Friend WithEvents colSlot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSoglia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRitardo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCriticita As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAtt1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUsc1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAtt2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUsc2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents bChiudi As System.Windows.Forms.Button
End Class
