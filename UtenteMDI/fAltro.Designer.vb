<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAltro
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAltro))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpVisualizzazione = New System.Windows.Forms.TabPage
        Me.cbTopMostAlarms = New System.Windows.Forms.CheckBox
        Me.tpReset = New System.Windows.Forms.TabPage
        Me.gbResEst = New System.Windows.Forms.GroupBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.lTempoResEst = New System.Windows.Forms.Label
        Me.cbSerial = New System.Windows.Forms.ComboBox
        Me.lSerial = New System.Windows.Forms.Label
        Me.gbResInt = New System.Windows.Forms.GroupBox
        Me.lLettura = New System.Windows.Forms.Label
        Me.lVolte = New System.Windows.Forms.Label
        Me.nudVolte = New System.Windows.Forms.NumericUpDown
        Me.rbVolte = New System.Windows.Forms.RadioButton
        Me.lSec = New System.Windows.Forms.Label
        Me.nudSec = New System.Windows.Forms.NumericUpDown
        Me.rbSec = New System.Windows.Forms.RadioButton
        Me.cbAbResInt = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpVisualizzazione.SuspendLayout()
        Me.tpReset.SuspendLayout()
        Me.gbResEst.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbResInt.SuspendLayout()
        CType(Me.nudVolte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSec, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(220, 289)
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
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpVisualizzazione)
        Me.TabControl1.Controls.Add(Me.tpReset)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(354, 271)
        Me.TabControl1.TabIndex = 1
        '
        'tpVisualizzazione
        '
        Me.tpVisualizzazione.Controls.Add(Me.cbTopMostAlarms)
        Me.tpVisualizzazione.Location = New System.Drawing.Point(4, 22)
        Me.tpVisualizzazione.Name = "tpVisualizzazione"
        Me.tpVisualizzazione.Padding = New System.Windows.Forms.Padding(3)
        Me.tpVisualizzazione.Size = New System.Drawing.Size(346, 245)
        Me.tpVisualizzazione.TabIndex = 0
        Me.tpVisualizzazione.Text = "Visualizzazione"
        Me.tpVisualizzazione.UseVisualStyleBackColor = True
        '
        'cbTopMostAlarms
        '
        Me.cbTopMostAlarms.AutoSize = True
        Me.cbTopMostAlarms.Location = New System.Drawing.Point(17, 15)
        Me.cbTopMostAlarms.Name = "cbTopMostAlarms"
        Me.cbTopMostAlarms.Size = New System.Drawing.Size(274, 17)
        Me.cbTopMostAlarms.TabIndex = 0
        Me.cbTopMostAlarms.Text = "Porta in primo piano quando scatta un nuovo allarme"
        Me.cbTopMostAlarms.UseVisualStyleBackColor = True
        '
        'tpReset
        '
        Me.tpReset.Controls.Add(Me.gbResEst)
        Me.tpReset.Controls.Add(Me.gbResInt)
        Me.tpReset.Location = New System.Drawing.Point(4, 22)
        Me.tpReset.Name = "tpReset"
        Me.tpReset.Padding = New System.Windows.Forms.Padding(3)
        Me.tpReset.Size = New System.Drawing.Size(346, 245)
        Me.tpReset.TabIndex = 1
        Me.tpReset.Text = "Reset"
        Me.tpReset.UseVisualStyleBackColor = True
        '
        'gbResEst
        '
        Me.gbResEst.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbResEst.Controls.Add(Me.NumericUpDown1)
        Me.gbResEst.Controls.Add(Me.lTempoResEst)
        Me.gbResEst.Controls.Add(Me.cbSerial)
        Me.gbResEst.Controls.Add(Me.lSerial)
        Me.gbResEst.Enabled = False
        Me.gbResEst.Location = New System.Drawing.Point(9, 138)
        Me.gbResEst.Name = "gbResEst"
        Me.gbResEst.Size = New System.Drawing.Size(329, 99)
        Me.gbResEst.TabIndex = 5
        Me.gbResEst.TabStop = False
        Me.gbResEst.Text = "Reset Esterno"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(150, 56)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(83, 20)
        Me.NumericUpDown1.TabIndex = 3
        '
        'lTempoResEst
        '
        Me.lTempoResEst.Location = New System.Drawing.Point(18, 55)
        Me.lTempoResEst.Name = "lTempoResEst"
        Me.lTempoResEst.Size = New System.Drawing.Size(126, 18)
        Me.lTempoResEst.TabIndex = 2
        Me.lTempoResEst.Text = "Tempo di Reset (s):"
        Me.lTempoResEst.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbSerial
        '
        Me.cbSerial.FormattingEnabled = True
        Me.cbSerial.Location = New System.Drawing.Point(150, 27)
        Me.cbSerial.Name = "cbSerial"
        Me.cbSerial.Size = New System.Drawing.Size(83, 21)
        Me.cbSerial.TabIndex = 1
        '
        'lSerial
        '
        Me.lSerial.Location = New System.Drawing.Point(18, 27)
        Me.lSerial.Name = "lSerial"
        Me.lSerial.Size = New System.Drawing.Size(126, 18)
        Me.lSerial.TabIndex = 0
        Me.lSerial.Text = "Porta Seriale:"
        Me.lSerial.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbResInt
        '
        Me.gbResInt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbResInt.Controls.Add(Me.lLettura)
        Me.gbResInt.Controls.Add(Me.lVolte)
        Me.gbResInt.Controls.Add(Me.nudVolte)
        Me.gbResInt.Controls.Add(Me.rbVolte)
        Me.gbResInt.Controls.Add(Me.lSec)
        Me.gbResInt.Controls.Add(Me.nudSec)
        Me.gbResInt.Controls.Add(Me.rbSec)
        Me.gbResInt.Controls.Add(Me.cbAbResInt)
        Me.gbResInt.Location = New System.Drawing.Point(9, 7)
        Me.gbResInt.Name = "gbResInt"
        Me.gbResInt.Size = New System.Drawing.Size(329, 125)
        Me.gbResInt.TabIndex = 4
        Me.gbResInt.TabStop = False
        Me.gbResInt.Text = "Reset Interno"
        '
        'lLettura
        '
        Me.lLettura.AutoSize = True
        Me.lLettura.Location = New System.Drawing.Point(33, 97)
        Me.lLettura.Name = "lLettura"
        Me.lLettura.Size = New System.Drawing.Size(115, 13)
        Me.lLettura.TabIndex = 7
        Me.lLettura.Text = "dall'ultima lettura valida"
        '
        'lVolte
        '
        Me.lVolte.AutoSize = True
        Me.lVolte.Location = New System.Drawing.Point(154, 73)
        Me.lVolte.Name = "lVolte"
        Me.lVolte.Size = New System.Drawing.Size(159, 13)
        Me.lVolte.TabIndex = 6
        Me.lVolte.Text = "volte il più lungo tempo di polling"
        '
        'nudVolte
        '
        Me.nudVolte.Location = New System.Drawing.Point(79, 71)
        Me.nudVolte.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudVolte.Name = "nudVolte"
        Me.nudVolte.Size = New System.Drawing.Size(69, 20)
        Me.nudVolte.TabIndex = 5
        Me.nudVolte.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'rbVolte
        '
        Me.rbVolte.AutoSize = True
        Me.rbVolte.Location = New System.Drawing.Point(17, 71)
        Me.rbVolte.Name = "rbVolte"
        Me.rbVolte.Size = New System.Drawing.Size(51, 17)
        Me.rbVolte.TabIndex = 4
        Me.rbVolte.TabStop = True
        Me.rbVolte.Text = "Dopo"
        Me.rbVolte.UseVisualStyleBackColor = True
        '
        'lSec
        '
        Me.lSec.AutoSize = True
        Me.lSec.Location = New System.Drawing.Point(154, 50)
        Me.lSec.Name = "lSec"
        Me.lSec.Size = New System.Drawing.Size(44, 13)
        Me.lSec.TabIndex = 3
        Me.lSec.Text = "secondi"
        '
        'nudSec
        '
        Me.nudSec.Location = New System.Drawing.Point(79, 48)
        Me.nudSec.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudSec.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudSec.Name = "nudSec"
        Me.nudSec.Size = New System.Drawing.Size(69, 20)
        Me.nudSec.TabIndex = 2
        Me.nudSec.Value = New Decimal(New Integer() {3600, 0, 0, 0})
        '
        'rbSec
        '
        Me.rbSec.AutoSize = True
        Me.rbSec.Location = New System.Drawing.Point(17, 48)
        Me.rbSec.Name = "rbSec"
        Me.rbSec.Size = New System.Drawing.Size(51, 17)
        Me.rbSec.TabIndex = 1
        Me.rbSec.TabStop = True
        Me.rbSec.Text = "Dopo"
        Me.rbSec.UseVisualStyleBackColor = True
        '
        'cbAbResInt
        '
        Me.cbAbResInt.AutoSize = True
        Me.cbAbResInt.Location = New System.Drawing.Point(17, 25)
        Me.cbAbResInt.Name = "cbAbResInt"
        Me.cbAbResInt.Size = New System.Drawing.Size(177, 17)
        Me.cbAbResInt.TabIndex = 0
        Me.cbAbResInt.Text = "Abilita Reset Interno Automatico"
        Me.cbAbResInt.UseVisualStyleBackColor = True
        '
        'fAltro
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(378, 330)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fAltro"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Altre Impostazioni"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpVisualizzazione.ResumeLayout(False)
        Me.tpVisualizzazione.PerformLayout()
        Me.tpReset.ResumeLayout(False)
        Me.gbResEst.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbResInt.ResumeLayout(False)
        Me.gbResInt.PerformLayout()
        CType(Me.nudVolte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSec, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpVisualizzazione As System.Windows.Forms.TabPage
    Friend WithEvents tpReset As System.Windows.Forms.TabPage
    Friend WithEvents gbResEst As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lTempoResEst As System.Windows.Forms.Label
    Friend WithEvents cbSerial As System.Windows.Forms.ComboBox
    Friend WithEvents lSerial As System.Windows.Forms.Label
    Friend WithEvents gbResInt As System.Windows.Forms.GroupBox
    Friend WithEvents lLettura As System.Windows.Forms.Label
    Friend WithEvents lVolte As System.Windows.Forms.Label
    Friend WithEvents nudVolte As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbVolte As System.Windows.Forms.RadioButton
    Friend WithEvents lSec As System.Windows.Forms.Label
    Friend WithEvents nudSec As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbSec As System.Windows.Forms.RadioButton
    Friend WithEvents cbAbResInt As System.Windows.Forms.CheckBox
    Friend WithEvents cbTopMostAlarms As System.Windows.Forms.CheckBox
End Class
