<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScadenzaDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.cbID = New System.Windows.Forms.ComboBox
        Me.lID = New System.Windows.Forms.Label
        Me.cbTipoVar = New System.Windows.Forms.ComboBox
        Me.lTipoVar = New System.Windows.Forms.Label
        Me.lInter = New System.Windows.Forms.Label
        Me.cbTipoIntervento = New System.Windows.Forms.ComboBox
        Me.lTempo = New System.Windows.Forms.Label
        Me.dtpTempo = New System.Windows.Forms.DateTimePicker
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(234, 123)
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
        'cbID
        '
        Me.cbID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbID.FormattingEnabled = True
        Me.cbID.Location = New System.Drawing.Point(140, 63)
        Me.cbID.Name = "cbID"
        Me.cbID.Size = New System.Drawing.Size(231, 21)
        Me.cbID.TabIndex = 12
        '
        'lID
        '
        Me.lID.Location = New System.Drawing.Point(8, 63)
        Me.lID.Name = "lID"
        Me.lID.Size = New System.Drawing.Size(126, 18)
        Me.lID.TabIndex = 11
        Me.lID.Text = "ID Ingresso/Uscita:"
        Me.lID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTipoVar
        '
        Me.cbTipoVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoVar.FormattingEnabled = True
        Me.cbTipoVar.Location = New System.Drawing.Point(140, 36)
        Me.cbTipoVar.Name = "cbTipoVar"
        Me.cbTipoVar.Size = New System.Drawing.Size(231, 21)
        Me.cbTipoVar.TabIndex = 10
        '
        'lTipoVar
        '
        Me.lTipoVar.Location = New System.Drawing.Point(8, 36)
        Me.lTipoVar.Name = "lTipoVar"
        Me.lTipoVar.Size = New System.Drawing.Size(126, 18)
        Me.lTipoVar.TabIndex = 9
        Me.lTipoVar.Text = "Tipo Di Sonda:"
        Me.lTipoVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lInter
        '
        Me.lInter.Location = New System.Drawing.Point(8, 9)
        Me.lInter.Name = "lInter"
        Me.lInter.Size = New System.Drawing.Size(126, 18)
        Me.lInter.TabIndex = 8
        Me.lInter.Text = "Tipo Di Scadenza:"
        Me.lInter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTipoIntervento
        '
        Me.cbTipoIntervento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoIntervento.FormattingEnabled = True
        Me.cbTipoIntervento.Location = New System.Drawing.Point(140, 9)
        Me.cbTipoIntervento.Name = "cbTipoIntervento"
        Me.cbTipoIntervento.Size = New System.Drawing.Size(231, 21)
        Me.cbTipoIntervento.TabIndex = 7
        '
        'lTempo
        '
        Me.lTempo.Location = New System.Drawing.Point(8, 91)
        Me.lTempo.Name = "lTempo"
        Me.lTempo.Size = New System.Drawing.Size(126, 18)
        Me.lTempo.TabIndex = 13
        Me.lTempo.Text = "Scadenza:"
        Me.lTempo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpTempo
        '
        Me.dtpTempo.CustomFormat = "dd/MM/yy HH:mm:ss"
        Me.dtpTempo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTempo.Location = New System.Drawing.Point(140, 90)
        Me.dtpTempo.Name = "dtpTempo"
        Me.dtpTempo.Size = New System.Drawing.Size(231, 20)
        Me.dtpTempo.TabIndex = 14
        '
        'ScadenzaDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(392, 164)
        Me.Controls.Add(Me.dtpTempo)
        Me.Controls.Add(Me.lTempo)
        Me.Controls.Add(Me.cbID)
        Me.Controls.Add(Me.lID)
        Me.Controls.Add(Me.cbTipoVar)
        Me.Controls.Add(Me.lTipoVar)
        Me.Controls.Add(Me.lInter)
        Me.Controls.Add(Me.cbTipoIntervento)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ScadenzaDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Nuova Scadenza"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cbID As System.Windows.Forms.ComboBox
    Friend WithEvents lID As System.Windows.Forms.Label
    Friend WithEvents cbTipoVar As System.Windows.Forms.ComboBox
    Friend WithEvents lTipoVar As System.Windows.Forms.Label
    Friend WithEvents lInter As System.Windows.Forms.Label
    Friend WithEvents cbTipoIntervento As System.Windows.Forms.ComboBox
    Friend WithEvents lTempo As System.Windows.Forms.Label
    Friend WithEvents dtpTempo As System.Windows.Forms.DateTimePicker
End Class
