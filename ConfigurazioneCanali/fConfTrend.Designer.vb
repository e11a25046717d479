<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfTrend
    Inherits ClassiBase.fCollPlus

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgwPagine = New System.Windows.Forms.DataGridView
        Me.colDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colIng1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colIng2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colIng3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLimiti = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgwPagine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'dgwPagine
        Me.dgwPagine.AllowUserToAddRows = False
        Me.dgwPagine.AllowUserToDeleteRows = False
        Me.dgwPagine.RowHeadersVisible = False
        Me.dgwPagine.Location = New System.Drawing.Point(8, 52)
        Me.dgwPagine.Size = New System.Drawing.Size(655, 330)
        Me.dgwPagine.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDescrizione, Me.colIng1, Me.colIng2, Me.colIng3, Me.colLimiti})
        Me.dgwPagine.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dgwPagine.ReadOnly = True
        Me.dgwPagine.MultiSelect = False
        Me.dgwPagine.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwPagine.BackgroundColor = System.Drawing.Color.White
        Me.dgwPagine.Name = "dgwPagine"
        'colDescrizione
        Me.colDescrizione.HeaderText = "Pagina"
        Me.colDescrizione.Name = "colDescrizione"
        Me.colDescrizione.Width = 200
        'colIng1
        Me.colIng1.HeaderText = "Ingresso 1"
        Me.colIng1.Name = "colIng1"
        Me.colIng1.Width = 90
        'colIng2
        Me.colIng2.HeaderText = "Ingresso 2"
        Me.colIng2.Name = "colIng2"
        Me.colIng2.Width = 90
        'colIng3
        Me.colIng3.HeaderText = "Ingresso 3"
        Me.colIng3.Name = "colIng3"
        Me.colIng3.Width = 90
        'colLimiti
        Me.colLimiti.HeaderText = "Scala"
        Me.colLimiti.Name = "colLimiti"
        Me.colLimiti.Width = 100
        '
        'fConfTrend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(671, 408)
        Me.Controls.Add(Me.dgwPagine)
        Me.CopiaVisible = True
        Me.MenuText = "Pagine"
        Me.Name = "fConfTrend"
        Me.Text = "Configurazione Pagine Trend"
        CType(Me.dgwPagine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents dgwPagine As System.Windows.Forms.DataGridView
    Friend WithEvents colDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIng1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIng2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIng3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLimiti As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
