<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial  Class fCambiaStato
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cbID = New System.Windows.Forms.ComboBox()
        Me.lID = New System.Windows.Forms.Label()
        Me.cbTipoVar = New System.Windows.Forms.ComboBox()
        Me.lTipoVar = New System.Windows.Forms.Label()
        Me.cbAbilitato = New System.Windows.Forms.CheckBox()
        Me.cbManut = New System.Windows.Forms.CheckBox()
        Me.cbCalibr = New System.Windows.Forms.CheckBox()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(182, 151)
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
        Me.cbID.ItemHeight = 13
        Me.cbID.Location = New System.Drawing.Point(144, 36)
        Me.cbID.Name = "cbID"
        Me.cbID.Size = New System.Drawing.Size(181, 21)
        Me.cbID.TabIndex = 8
        '
        'lID
        '
        Me.lID.Location = New System.Drawing.Point(12, 36)
        Me.lID.Name = "lID"
        Me.lID.Size = New System.Drawing.Size(126, 18)
        Me.lID.TabIndex = 9
        Me.lID.Text = "ID Ingresso/Uscita:"
        Me.lID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTipoVar
        '
        Me.cbTipoVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoVar.FormattingEnabled = True
        Me.cbTipoVar.ItemHeight = 13
        Me.cbTipoVar.Location = New System.Drawing.Point(144, 9)
        Me.cbTipoVar.Name = "cbTipoVar"
        Me.cbTipoVar.Size = New System.Drawing.Size(181, 21)
        Me.cbTipoVar.TabIndex = 7
        '
        'lTipoVar
        '
        Me.lTipoVar.Location = New System.Drawing.Point(12, 9)
        Me.lTipoVar.Name = "lTipoVar"
        Me.lTipoVar.Size = New System.Drawing.Size(126, 18)
        Me.lTipoVar.TabIndex = 6
        Me.lTipoVar.Text = "Tipo Di Sonda:"
        Me.lTipoVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbAbilitato
        '
        Me.cbAbilitato.AutoSize = True
        Me.cbAbilitato.Enabled = False
        Me.cbAbilitato.Location = New System.Drawing.Point(122, 73)
        Me.cbAbilitato.Name = "cbAbilitato"
        Me.cbAbilitato.Size = New System.Drawing.Size(63, 17)
        Me.cbAbilitato.TabIndex = 10
        Me.cbAbilitato.Text = "Abilitato"
        Me.cbAbilitato.UseVisualStyleBackColor = True
        '
        'cbManut
        '
        Me.cbManut.AutoSize = True
        Me.cbManut.Location = New System.Drawing.Point(122, 96)
        Me.cbManut.Name = "cbManut"
        Me.cbManut.Size = New System.Drawing.Size(105, 17)
        Me.cbManut.TabIndex = 11
        Me.cbManut.Text = "In Manutenzione"
        Me.cbManut.UseVisualStyleBackColor = True
        '
        'cbCalibr
        '
        Me.cbCalibr.AutoSize = True
        Me.cbCalibr.Location = New System.Drawing.Point(122, 119)
        Me.cbCalibr.Name = "cbCalibr"
        Me.cbCalibr.Size = New System.Drawing.Size(95, 17)
        Me.cbCalibr.TabIndex = 12
        Me.cbCalibr.Text = "In Calibrazione"
        Me.cbCalibr.UseVisualStyleBackColor = True
        '
        'fCambiaStato
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(340, 192)
        Me.Controls.Add(Me.cbCalibr)
        Me.Controls.Add(Me.cbManut)
        Me.Controls.Add(Me.cbAbilitato)
        Me.Controls.Add(Me.cbID)
        Me.Controls.Add(Me.lID)
        Me.Controls.Add(Me.cbTipoVar)
        Me.Controls.Add(Me.lTipoVar)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fCambiaStato"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modifica Stato Ingresso/Uscita"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cbID As System.Windows.Forms.ComboBox
    Friend WithEvents lID As System.Windows.Forms.Label
    Friend WithEvents cbTipoVar As System.Windows.Forms.ComboBox
    Friend WithEvents lTipoVar As System.Windows.Forms.Label
    Friend WithEvents cbAbilitato As System.Windows.Forms.CheckBox
    Friend WithEvents cbManut As System.Windows.Forms.CheckBox
    Friend WithEvents cbCalibr As System.Windows.Forms.CheckBox

End Class
