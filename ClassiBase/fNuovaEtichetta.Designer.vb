<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fNuovaEtichetta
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbNome = New System.Windows.Forms.TextBox()
        Me.cbOp1 = New System.Windows.Forms.ComboBox()
        Me.cbOp2 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudVal1 = New System.Windows.Forms.NumericUpDown()
        Me.nudVal2 = New System.Windows.Forms.NumericUpDown()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudVal1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudVal2, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(104, 100)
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
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 6
        Me.Cancel_Button.Text = "Annulla"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Nome:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbNome
        '
        Me.tbNome.Location = New System.Drawing.Point(109, 15)
        Me.tbNome.MaxLength = 20
        Me.tbNome.Name = "tbNome"
        Me.tbNome.Size = New System.Drawing.Size(129, 20)
        Me.tbNome.TabIndex = 0
        '
        'cbOp1
        '
        Me.cbOp1.FormattingEnabled = True
        Me.cbOp1.Location = New System.Drawing.Point(109, 41)
        Me.cbOp1.Name = "cbOp1"
        Me.cbOp1.Size = New System.Drawing.Size(59, 21)
        Me.cbOp1.TabIndex = 1
        '
        'cbOp2
        '
        Me.cbOp2.FormattingEnabled = True
        Me.cbOp2.Location = New System.Drawing.Point(109, 68)
        Me.cbOp2.Name = "cbOp2"
        Me.cbOp2.Size = New System.Drawing.Size(59, 21)
        Me.cbOp2.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Primo Vincolo:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Secondo Vincolo:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudVal1
        '
        Me.nudVal1.Location = New System.Drawing.Point(174, 42)
        Me.nudVal1.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudVal1.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.nudVal1.Name = "nudVal1"
        Me.nudVal1.Size = New System.Drawing.Size(64, 20)
        Me.nudVal1.TabIndex = 2
        '
        'nudVal2
        '
        Me.nudVal2.Location = New System.Drawing.Point(174, 69)
        Me.nudVal2.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudVal2.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.nudVal2.Name = "nudVal2"
        Me.nudVal2.Size = New System.Drawing.Size(64, 20)
        Me.nudVal2.TabIndex = 4
        '
        'fNuovaEtichetta
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(262, 141)
        Me.Controls.Add(Me.nudVal2)
        Me.Controls.Add(Me.nudVal1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbOp2)
        Me.Controls.Add(Me.cbOp1)
        Me.Controls.Add(Me.tbNome)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fNuovaEtichetta"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Nuova Etichetta"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.nudVal1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudVal2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbNome As System.Windows.Forms.TextBox
    Friend WithEvents cbOp1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbOp2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudVal1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudVal2 As System.Windows.Forms.NumericUpDown
End Class
