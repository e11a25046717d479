<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fImpostaPar
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fImpostaPar))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.nudMaxDistr = New System.Windows.Forms.NumericUpDown
        Me.lMaxDist = New System.Windows.Forms.Label
        Me.nudMinDistr = New System.Windows.Forms.NumericUpDown
        Me.lMinDist = New System.Windows.Forms.Label
        Me.nudAmpInt = New System.Windows.Forms.NumericUpDown
        Me.lAmpInt = New System.Windows.Forms.Label
        Me.nudIntDistr = New System.Windows.Forms.NumericUpDown
        Me.lIntDistr = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudMaxDistr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMinDistr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAmpInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIntDistr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(133, 126)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Annulla"
        '
        'nudMaxDistr
        '
        Me.nudMaxDistr.DecimalPlaces = 1
        Me.nudMaxDistr.Location = New System.Drawing.Point(159, 38)
        Me.nudMaxDistr.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudMaxDistr.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.nudMaxDistr.Name = "nudMaxDistr"
        Me.nudMaxDistr.Size = New System.Drawing.Size(78, 20)
        Me.nudMaxDistr.TabIndex = 16
        Me.nudMaxDistr.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'lMaxDist
        '
        Me.lMaxDist.Location = New System.Drawing.Point(12, 35)
        Me.lMaxDist.Name = "lMaxDist"
        Me.lMaxDist.Size = New System.Drawing.Size(140, 23)
        Me.lMaxDist.TabIndex = 17
        Me.lMaxDist.Text = "Massimo Distribuzione:"
        Me.lMaxDist.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudMinDistr
        '
        Me.nudMinDistr.DecimalPlaces = 1
        Me.nudMinDistr.Location = New System.Drawing.Point(159, 12)
        Me.nudMinDistr.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudMinDistr.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.nudMinDistr.Name = "nudMinDistr"
        Me.nudMinDistr.Size = New System.Drawing.Size(78, 20)
        Me.nudMinDistr.TabIndex = 15
        Me.nudMinDistr.Value = New Decimal(New Integer() {50, 0, 0, -2147483648})
        '
        'lMinDist
        '
        Me.lMinDist.Location = New System.Drawing.Point(12, 9)
        Me.lMinDist.Name = "lMinDist"
        Me.lMinDist.Size = New System.Drawing.Size(141, 23)
        Me.lMinDist.TabIndex = 14
        Me.lMinDist.Text = "Minimo Distribuzione:"
        Me.lMinDist.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudAmpInt
        '
        Me.nudAmpInt.DecimalPlaces = 1
        Me.nudAmpInt.Location = New System.Drawing.Point(159, 90)
        Me.nudAmpInt.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudAmpInt.Name = "nudAmpInt"
        Me.nudAmpInt.Size = New System.Drawing.Size(79, 20)
        Me.nudAmpInt.TabIndex = 21
        Me.nudAmpInt.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lAmpInt
        '
        Me.lAmpInt.Location = New System.Drawing.Point(13, 89)
        Me.lAmpInt.Name = "lAmpInt"
        Me.lAmpInt.Size = New System.Drawing.Size(140, 19)
        Me.lAmpInt.TabIndex = 20
        Me.lAmpInt.Text = "Ampiezza Intervallo:"
        Me.lAmpInt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudIntDistr
        '
        Me.nudIntDistr.Location = New System.Drawing.Point(159, 64)
        Me.nudIntDistr.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudIntDistr.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIntDistr.Name = "nudIntDistr"
        Me.nudIntDistr.Size = New System.Drawing.Size(47, 20)
        Me.nudIntDistr.TabIndex = 19
        Me.nudIntDistr.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lIntDistr
        '
        Me.lIntDistr.Location = New System.Drawing.Point(15, 61)
        Me.lIntDistr.Name = "lIntDistr"
        Me.lIntDistr.Size = New System.Drawing.Size(137, 23)
        Me.lIntDistr.TabIndex = 18
        Me.lIntDistr.Text = "Numero Intervalli:"
        Me.lIntDistr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'fImpostaPar
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(291, 167)
        Me.Controls.Add(Me.nudAmpInt)
        Me.Controls.Add(Me.lAmpInt)
        Me.Controls.Add(Me.nudIntDistr)
        Me.Controls.Add(Me.lIntDistr)
        Me.Controls.Add(Me.nudMaxDistr)
        Me.Controls.Add(Me.lMaxDist)
        Me.Controls.Add(Me.nudMinDistr)
        Me.Controls.Add(Me.lMinDist)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fImpostaPar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Imposta Parametri Distribuzione"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.nudMaxDistr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMinDistr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAmpInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIntDistr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents nudMaxDistr As System.Windows.Forms.NumericUpDown
    Friend WithEvents lMaxDist As System.Windows.Forms.Label
    Friend WithEvents nudMinDistr As System.Windows.Forms.NumericUpDown
    Friend WithEvents lMinDist As System.Windows.Forms.Label
    Friend WithEvents nudAmpInt As System.Windows.Forms.NumericUpDown
    Friend WithEvents lAmpInt As System.Windows.Forms.Label
    Friend WithEvents nudIntDistr As System.Windows.Forms.NumericUpDown
    Friend WithEvents lIntDistr As System.Windows.Forms.Label

End Class
