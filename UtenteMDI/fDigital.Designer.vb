<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDigital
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDigital))
        Me.dgwDig = New System.Windows.Forms.DataGridView()
        Me.Nome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Valore = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgwDig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgwDig
        '
        Me.dgwDig.AllowUserToAddRows = False
        Me.dgwDig.AllowUserToDeleteRows = False
        Me.dgwDig.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwDig.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nome, Me.Valore})
        Me.dgwDig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgwDig.Location = New System.Drawing.Point(0, 0)
        Me.dgwDig.MultiSelect = False
        Me.dgwDig.Name = "dgwDig"
        Me.dgwDig.ReadOnly = True
        Me.dgwDig.RowHeadersVisible = False
        Me.dgwDig.Size = New System.Drawing.Size(229, 327)
        Me.dgwDig.TabIndex = 0
        '
        'Nome
        '
        Me.Nome.HeaderText = "Nome"
        Me.Nome.Name = "Nome"
        Me.Nome.ReadOnly = True
        Me.Nome.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Nome.Width = 150
        '
        'Valore
        '
        Me.Valore.HeaderText = "Valore"
        Me.Valore.Name = "Valore"
        Me.Valore.ReadOnly = True
        Me.Valore.Width = 50
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'fDigital
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(229, 327)
        Me.Controls.Add(Me.dgwDig)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fDigital"
        Me.Text = "Stato Ingressi Digitali"
        CType(Me.dgwDig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgwDig As System.Windows.Forms.DataGridView
    Friend WithEvents Nome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Valore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
