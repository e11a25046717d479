<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfCanali
    Inherits ClassiBase.fCollPlus

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgwIngressi = New System.Windows.Forms.DataGridView
        Me.colID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAbilitato = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colDispositivo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFullAddress = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgwIngressi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwIngressi
        Me.dgwIngressi.AllowUserToAddRows = False
        Me.dgwIngressi.AllowUserToDeleteRows = False
        Me.dgwIngressi.RowHeadersVisible = False
        Me.dgwIngressi.Location = New System.Drawing.Point(8, 52)
        Me.dgwIngressi.Size = New System.Drawing.Size(655, 330)
        Me.dgwIngressi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colID, Me.colDescrizione, Me.colTipo, Me.colAbilitato, Me.colDispositivo, Me.colFullAddress})
        Me.dgwIngressi.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwIngressi.ReadOnly = True
        Me.dgwIngressi.MultiSelect = False
        Me.dgwIngressi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwIngressi.BackgroundColor = System.Drawing.Color.White
        Me.dgwIngressi.Name = "dgwIngressi"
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
        'fConfCanali
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 408)
        Me.Controls.Add(Me.dgwIngressi)
        Me.CopiaVisible = True
        Me.MenuText = "Ingressi"
        Me.Name = "fConfCanali"
        Me.Text = "Configurazione Ingressi"
        CType(Me.dgwIngressi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents dgwIngressi As System.Windows.Forms.DataGridView
    Friend WithEvents colID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAbilitato As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDispositivo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullAddress As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
