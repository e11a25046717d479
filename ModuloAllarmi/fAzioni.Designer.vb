<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAzioni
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAzioni))
        Me.dgwAzioni = New System.Windows.Forms.DataGridView
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Ingresso = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.All = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Azione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TempoAzione = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.bElimina = New System.Windows.Forms.Button
        CType(Me.dgwAzioni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgwAzioni
        '
        Me.dgwAzioni.AllowUserToAddRows = False
        Me.dgwAzioni.AllowUserToDeleteRows = False
        Me.dgwAzioni.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgwAzioni.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgwAzioni.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.Ingresso, Me.All, Me.Azione, Me.TempoAzione})
        Me.dgwAzioni.Location = New System.Drawing.Point(0, 0)
        Me.dgwAzioni.Name = "dgwAzioni"
        Me.dgwAzioni.ReadOnly = True
        Me.dgwAzioni.RowHeadersVisible = False
        Me.dgwAzioni.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgwAzioni.Size = New System.Drawing.Size(536, 232)
        Me.dgwAzioni.TabIndex = 0
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 50
        '
        'Ingresso
        '
        Me.Ingresso.HeaderText = "Ingresso"
        Me.Ingresso.Name = "Ingresso"
        Me.Ingresso.ReadOnly = True
        Me.Ingresso.Width = 130
        '
        'All
        '
        Me.All.HeaderText = "All."
        Me.All.Name = "All"
        Me.All.ReadOnly = True
        Me.All.Width = 40
        '
        'Azione
        '
        Me.Azione.HeaderText = "Azione"
        Me.Azione.Name = "Azione"
        Me.Azione.ReadOnly = True
        Me.Azione.Width = 150
        '
        'TempoAzione
        '
        Me.TempoAzione.HeaderText = "Data/Ora Azione"
        Me.TempoAzione.Name = "TempoAzione"
        Me.TempoAzione.ReadOnly = True
        Me.TempoAzione.Width = 140
        '
        'bElimina
        '
        Me.bElimina.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bElimina.Location = New System.Drawing.Point(12, 244)
        Me.bElimina.Name = "bElimina"
        Me.bElimina.Size = New System.Drawing.Size(94, 23)
        Me.bElimina.TabIndex = 1
        Me.bElimina.Text = "Elimina Azione"
        Me.bElimina.UseVisualStyleBackColor = True
        '
        'fAzioni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 279)
        Me.Controls.Add(Me.bElimina)
        Me.Controls.Add(Me.dgwAzioni)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fAzioni"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Azioni Non Eseguite"
        CType(Me.dgwAzioni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgwAzioni As System.Windows.Forms.DataGridView
    Friend WithEvents bElimina As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ingresso As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents All As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Azione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TempoAzione As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
