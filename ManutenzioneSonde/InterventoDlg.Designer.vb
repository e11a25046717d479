<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InterventoDlg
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InterventoDlg))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.cbTipoIntervento = New System.Windows.Forms.ComboBox
        Me.lInter = New System.Windows.Forms.Label
        Me.lTipoVar = New System.Windows.Forms.Label
        Me.cbTipoVar = New System.Windows.Forms.ComboBox
        Me.lID = New System.Windows.Forms.Label
        Me.cbID = New System.Windows.Forms.ComboBox
        Me.lNote = New System.Windows.Forms.Label
        Me.tbNote = New System.Windows.Forms.TextBox
        Me.cbCal = New System.Windows.Forms.CheckBox
        Me.lInizio = New System.Windows.Forms.Label
        Me.lFine = New System.Windows.Forms.Label
        Me.dtpInizio = New System.Windows.Forms.DateTimePicker
        Me.dtpFine = New System.Windows.Forms.DateTimePicker
        Me.lValiditaCal = New System.Windows.Forms.Label
        Me.nudValCal = New System.Windows.Forms.NumericUpDown
        Me.lGiorni = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudValCal, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(239, 341)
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
        'cbTipoIntervento
        '
        Me.cbTipoIntervento.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoIntervento.FormattingEnabled = True
        Me.cbTipoIntervento.ItemHeight = 13
        Me.cbTipoIntervento.Location = New System.Drawing.Point(144, 60)
        Me.cbTipoIntervento.Name = "cbTipoIntervento"
        Me.cbTipoIntervento.Size = New System.Drawing.Size(231, 21)
        Me.cbTipoIntervento.TabIndex = 3
        '
        'lInter
        '
        Me.lInter.Location = New System.Drawing.Point(12, 60)
        Me.lInter.Name = "lInter"
        Me.lInter.Size = New System.Drawing.Size(126, 18)
        Me.lInter.TabIndex = 2
        Me.lInter.Text = "Tipo Di Intervento:"
        Me.lInter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lTipoVar
        '
        Me.lTipoVar.Location = New System.Drawing.Point(12, 87)
        Me.lTipoVar.Name = "lTipoVar"
        Me.lTipoVar.Size = New System.Drawing.Size(126, 18)
        Me.lTipoVar.TabIndex = 3
        Me.lTipoVar.Text = "Tipo Di Sonda:"
        Me.lTipoVar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbTipoVar
        '
        Me.cbTipoVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoVar.FormattingEnabled = True
        Me.cbTipoVar.ItemHeight = 13
        Me.cbTipoVar.Location = New System.Drawing.Point(144, 87)
        Me.cbTipoVar.Name = "cbTipoVar"
        Me.cbTipoVar.Size = New System.Drawing.Size(231, 21)
        Me.cbTipoVar.TabIndex = 4
        '
        'lID
        '
        Me.lID.Location = New System.Drawing.Point(12, 114)
        Me.lID.Name = "lID"
        Me.lID.Size = New System.Drawing.Size(126, 18)
        Me.lID.TabIndex = 5
        Me.lID.Text = "ID Ingresso/Uscita:"
        Me.lID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbID
        '
        Me.cbID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbID.FormattingEnabled = True
        Me.cbID.ItemHeight = 13
        Me.cbID.Location = New System.Drawing.Point(144, 114)
        Me.cbID.Name = "cbID"
        Me.cbID.Size = New System.Drawing.Size(231, 21)
        Me.cbID.TabIndex = 5
        '
        'lNote
        '
        Me.lNote.Location = New System.Drawing.Point(12, 167)
        Me.lNote.Name = "lNote"
        Me.lNote.Size = New System.Drawing.Size(126, 18)
        Me.lNote.TabIndex = 7
        Me.lNote.Text = "Note:"
        Me.lNote.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tbNote
        '
        Me.tbNote.Location = New System.Drawing.Point(144, 167)
        Me.tbNote.MaxLength = 500
        Me.tbNote.Multiline = True
        Me.tbNote.Name = "tbNote"
        Me.tbNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbNote.Size = New System.Drawing.Size(231, 115)
        Me.tbNote.TabIndex = 7
        '
        'cbCal
        '
        Me.cbCal.AutoSize = True
        Me.cbCal.Location = New System.Drawing.Point(82, 293)
        Me.cbCal.Name = "cbCal"
        Me.cbCal.Size = New System.Drawing.Size(234, 17)
        Me.cbCal.TabIndex = 8
        Me.cbCal.Text = "L'intervento può aver alterato la calibrazione"
        Me.cbCal.UseVisualStyleBackColor = True
        '
        'lInizio
        '
        Me.lInizio.Location = New System.Drawing.Point(12, 9)
        Me.lInizio.Name = "lInizio"
        Me.lInizio.Size = New System.Drawing.Size(126, 18)
        Me.lInizio.TabIndex = 10
        Me.lInizio.Text = "Inizio Intervento:"
        Me.lInizio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lFine
        '
        Me.lFine.Location = New System.Drawing.Point(12, 35)
        Me.lFine.Name = "lFine"
        Me.lFine.Size = New System.Drawing.Size(126, 18)
        Me.lFine.TabIndex = 11
        Me.lFine.Text = "Fine Intervento:"
        Me.lFine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpInizio
        '
        Me.dtpInizio.CustomFormat = "dd/MM/yy HH:mm:ss"
        Me.dtpInizio.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpInizio.Location = New System.Drawing.Point(144, 8)
        Me.dtpInizio.Name = "dtpInizio"
        Me.dtpInizio.Size = New System.Drawing.Size(231, 20)
        Me.dtpInizio.TabIndex = 1
        '
        'dtpFine
        '
        Me.dtpFine.CustomFormat = "dd/MM/yy HH:mm:ss"
        Me.dtpFine.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpFine.Location = New System.Drawing.Point(144, 34)
        Me.dtpFine.Name = "dtpFine"
        Me.dtpFine.Size = New System.Drawing.Size(231, 20)
        Me.dtpFine.TabIndex = 2
        '
        'lValiditaCal
        '
        Me.lValiditaCal.Location = New System.Drawing.Point(12, 140)
        Me.lValiditaCal.Name = "lValiditaCal"
        Me.lValiditaCal.Size = New System.Drawing.Size(126, 18)
        Me.lValiditaCal.TabIndex = 14
        Me.lValiditaCal.Text = "Validità Calibrazione:"
        Me.lValiditaCal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudValCal
        '
        Me.nudValCal.Location = New System.Drawing.Point(144, 141)
        Me.nudValCal.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudValCal.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudValCal.Name = "nudValCal"
        Me.nudValCal.Size = New System.Drawing.Size(107, 20)
        Me.nudValCal.TabIndex = 6
        Me.nudValCal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lGiorni
        '
        Me.lGiorni.AutoSize = True
        Me.lGiorni.Location = New System.Drawing.Point(257, 143)
        Me.lGiorni.Name = "lGiorni"
        Me.lGiorni.Size = New System.Drawing.Size(32, 13)
        Me.lGiorni.TabIndex = 16
        Me.lGiorni.Text = "giorni"
        '
        'InterventoDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(397, 382)
        Me.Controls.Add(Me.lGiorni)
        Me.Controls.Add(Me.nudValCal)
        Me.Controls.Add(Me.lValiditaCal)
        Me.Controls.Add(Me.dtpFine)
        Me.Controls.Add(Me.dtpInizio)
        Me.Controls.Add(Me.lFine)
        Me.Controls.Add(Me.lInizio)
        Me.Controls.Add(Me.cbCal)
        Me.Controls.Add(Me.tbNote)
        Me.Controls.Add(Me.lNote)
        Me.Controls.Add(Me.cbID)
        Me.Controls.Add(Me.lID)
        Me.Controls.Add(Me.cbTipoVar)
        Me.Controls.Add(Me.lTipoVar)
        Me.Controls.Add(Me.lInter)
        Me.Controls.Add(Me.cbTipoIntervento)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InterventoDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Registra Intervento"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.nudValCal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cbTipoIntervento As System.Windows.Forms.ComboBox
    Friend WithEvents lInter As System.Windows.Forms.Label
    Friend WithEvents lTipoVar As System.Windows.Forms.Label
    Friend WithEvents cbTipoVar As System.Windows.Forms.ComboBox
    Friend WithEvents lID As System.Windows.Forms.Label
    Friend WithEvents cbID As System.Windows.Forms.ComboBox
    Friend WithEvents lNote As System.Windows.Forms.Label
    Friend WithEvents tbNote As System.Windows.Forms.TextBox
    Friend WithEvents cbCal As System.Windows.Forms.CheckBox
    Friend WithEvents lInizio As System.Windows.Forms.Label
    Friend WithEvents lFine As System.Windows.Forms.Label
    Friend WithEvents dtpInizio As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFine As System.Windows.Forms.DateTimePicker
    Friend WithEvents lValiditaCal As System.Windows.Forms.Label
    Friend WithEvents nudValCal As System.Windows.Forms.NumericUpDown
    Friend WithEvents lGiorni As System.Windows.Forms.Label

End Class
