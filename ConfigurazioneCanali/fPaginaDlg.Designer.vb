<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPaginaDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lDescrizione = New System.Windows.Forms.Label
        Me.tbDescrizione = New System.Windows.Forms.TextBox
        Me.dgwCanali = New System.Windows.Forms.DataGridView
        Me.colN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colIngresso = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colColore = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.dgwAllarmiPag = New System.Windows.Forms.DataGridView
        Me.colAllN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAllIngresso = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colAllSoglia = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colAllColore = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colAllRT = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.lLimiteAlto = New System.Windows.Forms.Label
        Me.nudLimiteAlto = New System.Windows.Forms.NumericUpDown
        Me.lLimiteBasso = New System.Windows.Forms.Label
        Me.nudLimiteBasso = New System.Windows.Forms.NumericUpDown
        Me.lZoom = New System.Windows.Forms.Label
        Me.nudZoom = New System.Windows.Forms.NumericUpDown
        Me.lAggiornamento = New System.Windows.Forms.Label
        Me.nudAggiornamento = New System.Windows.Forms.NumericUpDown
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        CType(Me.dgwCanali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwAllarmiPag, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimiteAlto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimiteBasso, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAggiornamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'lDescrizione
        Me.lDescrizione.AutoSize = True
        Me.lDescrizione.Location = New System.Drawing.Point(10, 12)
        Me.lDescrizione.Text = "Descrizione:"
        Me.lDescrizione.Name = "lDescrizione"
        'tbDescrizione
        Me.tbDescrizione.Location = New System.Drawing.Point(100, 9)
        Me.tbDescrizione.Size = New System.Drawing.Size(250, 20)
        Me.tbDescrizione.MaxLength = 50
        Me.tbDescrizione.Name = "tbDescrizione"
        'dgwCanali
        Me.dgwCanali.AllowUserToAddRows = False
        Me.dgwCanali.AllowUserToDeleteRows = False
        Me.dgwCanali.RowHeadersVisible = False
        Me.dgwCanali.Location = New System.Drawing.Point(10, 40)
        Me.dgwCanali.Size = New System.Drawing.Size(420, 90)
        Me.dgwCanali.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colN, Me.colIngresso, Me.colColore})
        Me.dgwCanali.Name = "dgwCanali"
        'colN
        Me.colN.HeaderText = "N."
        Me.colN.Name = "colN"
        Me.colN.Width = 30
        Me.colN.ReadOnly = True
        'colIngresso
        Me.colIngresso.HeaderText = "Ingresso"
        Me.colIngresso.Name = "colIngresso"
        Me.colIngresso.Width = 150
        'colColore
        Me.colColore.HeaderText = "Colore"
        Me.colColore.Name = "colColore"
        Me.colColore.Width = 120
        'dgwAllarmiPag
        Me.dgwAllarmiPag.AllowUserToAddRows = False
        Me.dgwAllarmiPag.AllowUserToDeleteRows = False
        Me.dgwAllarmiPag.RowHeadersVisible = False
        Me.dgwAllarmiPag.Location = New System.Drawing.Point(10, 138)
        Me.dgwAllarmiPag.Size = New System.Drawing.Size(420, 112)
        Me.dgwAllarmiPag.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colAllN, Me.colAllIngresso, Me.colAllSoglia, Me.colAllColore, Me.colAllRT})
        Me.dgwAllarmiPag.Name = "dgwAllarmiPag"
        'colAllN
        Me.colAllN.HeaderText = "N."
        Me.colAllN.Name = "colAllN"
        Me.colAllN.Width = 30
        Me.colAllN.ReadOnly = True
        'colAllIngresso
        Me.colAllIngresso.HeaderText = "Allarme di"
        Me.colAllIngresso.Name = "colAllIngresso"
        Me.colAllIngresso.Width = 120
        'colAllSoglia
        Me.colAllSoglia.HeaderText = "Soglia"
        Me.colAllSoglia.Name = "colAllSoglia"
        Me.colAllSoglia.Width = 60
        'colAllColore
        Me.colAllColore.HeaderText = "Colore"
        Me.colAllColore.Name = "colAllColore"
        Me.colAllColore.Width = 100
        'colAllRT
        Me.colAllRT.HeaderText = "Real time"
        Me.colAllRT.Name = "colAllRT"
        Me.colAllRT.Width = 60
        'lLimiteAlto
        Me.lLimiteAlto.AutoSize = True
        Me.lLimiteAlto.Location = New System.Drawing.Point(10, 262)
        Me.lLimiteAlto.Text = "Limite alto:"
        Me.lLimiteAlto.Name = "lLimiteAlto"
        'nudLimiteAlto
        Me.nudLimiteAlto.Location = New System.Drawing.Point(100, 260)
        Me.nudLimiteAlto.Size = New System.Drawing.Size(80, 20)
        Me.nudLimiteAlto.Minimum = New Decimal(-100000)
        Me.nudLimiteAlto.Maximum = New Decimal(100000)
        Me.nudLimiteAlto.DecimalPlaces = 2
        Me.nudLimiteAlto.Name = "nudLimiteAlto"
        'lLimiteBasso
        Me.lLimiteBasso.AutoSize = True
        Me.lLimiteBasso.Location = New System.Drawing.Point(200, 262)
        Me.lLimiteBasso.Text = "Limite basso:"
        Me.lLimiteBasso.Name = "lLimiteBasso"
        'nudLimiteBasso
        Me.nudLimiteBasso.Location = New System.Drawing.Point(290, 260)
        Me.nudLimiteBasso.Size = New System.Drawing.Size(80, 20)
        Me.nudLimiteBasso.Minimum = New Decimal(-100000)
        Me.nudLimiteBasso.Maximum = New Decimal(100000)
        Me.nudLimiteBasso.DecimalPlaces = 2
        Me.nudLimiteBasso.Name = "nudLimiteBasso"
        'lZoom
        Me.lZoom.AutoSize = True
        Me.lZoom.Location = New System.Drawing.Point(10, 290)
        Me.lZoom.Text = "Zoom:"
        Me.lZoom.Name = "lZoom"
        'nudZoom
        Me.nudZoom.Location = New System.Drawing.Point(100, 288)
        Me.nudZoom.Size = New System.Drawing.Size(80, 20)
        Me.nudZoom.Minimum = New Decimal(0)
        Me.nudZoom.Maximum = New Decimal(16)
        Me.nudZoom.Name = "nudZoom"
        'lAggiornamento
        Me.lAggiornamento.AutoSize = True
        Me.lAggiornamento.Location = New System.Drawing.Point(200, 290)
        Me.lAggiornamento.Text = "Aggiorna (s):"
        Me.lAggiornamento.Name = "lAggiornamento"
        'nudAggiornamento
        Me.nudAggiornamento.Location = New System.Drawing.Point(290, 288)
        Me.nudAggiornamento.Size = New System.Drawing.Size(80, 20)
        Me.nudAggiornamento.Minimum = New Decimal(0)
        Me.nudAggiornamento.Maximum = New Decimal(3600)
        Me.nudAggiornamento.Name = "nudAggiornamento"
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(274, 320)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OK_Button.Name = "OK_Button"
        'Cancel_Button
        Me.Cancel_Button.Location = New System.Drawing.Point(355, 320)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Annulla"
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'fPaginaDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 352)
        Me.Controls.Add(Me.lDescrizione)
        Me.Controls.Add(Me.tbDescrizione)
        Me.Controls.Add(Me.dgwCanali)
        Me.Controls.Add(Me.dgwAllarmiPag)
        Me.Controls.Add(Me.lLimiteAlto)
        Me.Controls.Add(Me.nudLimiteAlto)
        Me.Controls.Add(Me.lLimiteBasso)
        Me.Controls.Add(Me.nudLimiteBasso)
        Me.Controls.Add(Me.lZoom)
        Me.Controls.Add(Me.nudZoom)
        Me.Controls.Add(Me.lAggiornamento)
        Me.Controls.Add(Me.nudAggiornamento)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "fPaginaDlg"
        Me.Text = "Pagina Trend"
        CType(Me.dgwCanali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwAllarmiPag, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimiteAlto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimiteBasso, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAggiornamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lDescrizione As System.Windows.Forms.Label
    Friend WithEvents tbDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents dgwCanali As System.Windows.Forms.DataGridView
    Friend WithEvents colN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colIngresso As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colColore As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents dgwAllarmiPag As System.Windows.Forms.DataGridView
    Friend WithEvents colAllN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAllIngresso As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAllSoglia As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAllColore As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAllRT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lLimiteAlto As System.Windows.Forms.Label
    Friend WithEvents nudLimiteAlto As System.Windows.Forms.NumericUpDown
    Friend WithEvents lLimiteBasso As System.Windows.Forms.Label
    Friend WithEvents nudLimiteBasso As System.Windows.Forms.NumericUpDown
    Friend WithEvents lZoom As System.Windows.Forms.Label
    Friend WithEvents nudZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents lAggiornamento As System.Windows.Forms.Label
    Friend WithEvents nudAggiornamento As System.Windows.Forms.NumericUpDown
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
