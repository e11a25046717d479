<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfUscite
    Inherits ClassiBase.fCollPlus

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgwUscite = New System.Windows.Forms.DataGridView
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAbilitato = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colDispositivo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFullAddress = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgwUscite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwUscite
        Me.dgwUscite.AllowUserToAddRows = False
        Me.dgwUscite.AllowUserToDeleteRows = False
        Me.dgwUscite.RowHeadersVisible = False
        Me.dgwUscite.Location = New System.Drawing.Point(8, 52)
        Me.dgwUscite.Size = New System.Drawing.Size(655, 330)
        Me.dgwUscite.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.colDescrizione, Me.colTipo, Me.colAbilitato, Me.colDispositivo, Me.colFullAddress})
        Me.dgwUscite.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwUscite.ReadOnly = True
        Me.dgwUscite.MultiSelect = False
        Me.dgwUscite.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwUscite.BackgroundColor = System.Drawing.Color.White
        Me.dgwUscite.Name = "dgwUscite"
        'colID
        Me.colID.HeaderText = "ID"
        Me.colID.Name = "colID"
        Me.colID.Width = 80
        'colDescrizione
        Me.colDescrizione.HeaderText = "Descrizione"
        Me.colDescrizione.Name = "colDescrizione"
        Me.colDescrizione.Width = 200
        'colTipo
        Me.colTipo.HeaderText = "Tipo"
        Me.colTipo.Name = "colTipo"
        Me.colTipo.Width = 90
        'colAbilitato
        Me.colAbilitato.HeaderText = "Abilitato"
        Me.colAbilitato.Name = "colAbilitato"
        Me.colAbilitato.Width = 60
        'colDispositivo
        Me.colDispositivo.HeaderText = "Dispositivo"
        Me.colDispositivo.Name = "colDispositivo"
        Me.colDispositivo.Width = 80
        'colFullAddress
        Me.colFullAddress.HeaderText = "Indirizzo"
        Me.colFullAddress.Name = "colFullAddress"
        Me.colFullAddress.Width = 120
        '
        'fConfUscite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 408)
        Me.Controls.Add(Me.dgwUscite)
        Me.CopiaVisible = True
        Me.MenuText = "Uscite"
        Me.Name = "fConfUscite"
        Me.Text = "Configurazione Uscite"
        CType(Me.dgwUscite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents dgwUscite As System.Windows.Forms.DataGridView
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAbilitato As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDispositivo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullAddress As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
