<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStatoSistema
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStatoSistema))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.cbAttiva = New System.Windows.Forms.CheckBox
        Me.gbInvio = New System.Windows.Forms.GroupBox
        Me.dtpOra = New System.Windows.Forms.DateTimePicker
        Me.lOre = New System.Windows.Forms.Label
        Me.nudIntervallo = New System.Windows.Forms.NumericUpDown
        Me.rbOra = New System.Windows.Forms.RadioButton
        Me.rbPeriodo = New System.Windows.Forms.RadioButton
        Me.cbInviaSms = New System.Windows.Forms.CheckBox
        Me.cbInviaMail = New System.Windows.Forms.CheckBox
        Me.gbIblog = New System.Windows.Forms.GroupBox
        Me.cbInviaBlog = New System.Windows.Forms.CheckBox
        Me.lIdBlog = New System.Windows.Forms.Label
        Me.lInviaBlog = New System.Windows.Forms.Label
        Me.nudBlog = New System.Windows.Forms.NumericUpDown
        Me.lMinuti = New System.Windows.Forms.Label
        Me.nudIDBlog = New System.Windows.Forms.NumericUpDown
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbInvio.SuspendLayout()
        CType(Me.nudIntervallo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbIblog.SuspendLayout()
        CType(Me.nudBlog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudIDBlog, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(152, 261)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Annulla"
        '
        'cbAttiva
        '
        Me.cbAttiva.AutoSize = True
        Me.cbAttiva.Location = New System.Drawing.Point(12, 12)
        Me.cbAttiva.Name = "cbAttiva"
        Me.cbAttiva.Size = New System.Drawing.Size(167, 17)
        Me.cbAttiva.TabIndex = 9
        Me.cbAttiva.Text = "Abilita Invio Stato Del Sistema"
        Me.cbAttiva.UseVisualStyleBackColor = True
        '
        'gbInvio
        '
        Me.gbInvio.Controls.Add(Me.dtpOra)
        Me.gbInvio.Controls.Add(Me.lOre)
        Me.gbInvio.Controls.Add(Me.nudIntervallo)
        Me.gbInvio.Controls.Add(Me.rbOra)
        Me.gbInvio.Controls.Add(Me.rbPeriodo)
        Me.gbInvio.Controls.Add(Me.cbInviaSms)
        Me.gbInvio.Controls.Add(Me.cbInviaMail)
        Me.gbInvio.Location = New System.Drawing.Point(12, 35)
        Me.gbInvio.Name = "gbInvio"
        Me.gbInvio.Size = New System.Drawing.Size(286, 108)
        Me.gbInvio.TabIndex = 10
        Me.gbInvio.TabStop = False
        Me.gbInvio.Text = "Gestione Invio Mail/Sms"
        '
        'dtpOra
        '
        Me.dtpOra.CustomFormat = "HH:mm"
        Me.dtpOra.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpOra.Location = New System.Drawing.Point(175, 73)
        Me.dtpOra.Name = "dtpOra"
        Me.dtpOra.ShowUpDown = True
        Me.dtpOra.Size = New System.Drawing.Size(68, 20)
        Me.dtpOra.TabIndex = 6
        '
        'lOre
        '
        Me.lOre.AutoSize = True
        Me.lOre.Location = New System.Drawing.Point(193, 49)
        Me.lOre.Name = "lOre"
        Me.lOre.Size = New System.Drawing.Size(24, 13)
        Me.lOre.TabIndex = 5
        Me.lOre.Text = "Ore"
        '
        'nudIntervallo
        '
        Me.nudIntervallo.Location = New System.Drawing.Point(123, 47)
        Me.nudIntervallo.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nudIntervallo.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIntervallo.Name = "nudIntervallo"
        Me.nudIntervallo.Size = New System.Drawing.Size(59, 20)
        Me.nudIntervallo.TabIndex = 4
        Me.nudIntervallo.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbOra
        '
        Me.rbOra.AutoSize = True
        Me.rbOra.Location = New System.Drawing.Point(39, 75)
        Me.rbOra.Name = "rbOra"
        Me.rbOra.Size = New System.Drawing.Size(130, 17)
        Me.rbOra.TabIndex = 3
        Me.rbOra.TabStop = True
        Me.rbOra.Text = "Invia Ogni Giorno Alle:"
        Me.rbOra.UseVisualStyleBackColor = True
        '
        'rbPeriodo
        '
        Me.rbPeriodo.AutoSize = True
        Me.rbPeriodo.Location = New System.Drawing.Point(39, 47)
        Me.rbPeriodo.Name = "rbPeriodo"
        Me.rbPeriodo.Size = New System.Drawing.Size(73, 17)
        Me.rbPeriodo.TabIndex = 2
        Me.rbPeriodo.TabStop = True
        Me.rbPeriodo.Text = "Invia Ogni"
        Me.rbPeriodo.UseVisualStyleBackColor = True
        '
        'cbInviaSms
        '
        Me.cbInviaSms.AutoSize = True
        Me.cbInviaSms.Location = New System.Drawing.Point(143, 19)
        Me.cbInviaSms.Name = "cbInviaSms"
        Me.cbInviaSms.Size = New System.Drawing.Size(72, 17)
        Me.cbInviaSms.TabIndex = 1
        Me.cbInviaSms.Text = "Invia Sms"
        Me.cbInviaSms.UseVisualStyleBackColor = True
        '
        'cbInviaMail
        '
        Me.cbInviaMail.AutoSize = True
        Me.cbInviaMail.Location = New System.Drawing.Point(39, 19)
        Me.cbInviaMail.Name = "cbInviaMail"
        Me.cbInviaMail.Size = New System.Drawing.Size(71, 17)
        Me.cbInviaMail.TabIndex = 0
        Me.cbInviaMail.Text = "Invia Mail"
        Me.cbInviaMail.UseVisualStyleBackColor = True
        '
        'gbIblog
        '
        Me.gbIblog.Controls.Add(Me.nudIDBlog)
        Me.gbIblog.Controls.Add(Me.lMinuti)
        Me.gbIblog.Controls.Add(Me.nudBlog)
        Me.gbIblog.Controls.Add(Me.lInviaBlog)
        Me.gbIblog.Controls.Add(Me.lIdBlog)
        Me.gbIblog.Controls.Add(Me.cbInviaBlog)
        Me.gbIblog.Location = New System.Drawing.Point(12, 149)
        Me.gbIblog.Name = "gbIblog"
        Me.gbIblog.Size = New System.Drawing.Size(286, 104)
        Me.gbIblog.TabIndex = 11
        Me.gbIblog.TabStop = False
        Me.gbIblog.Text = "Gestione Invio al Ralravik I-Blog"
        '
        'cbInviaBlog
        '
        Me.cbInviaBlog.AutoSize = True
        Me.cbInviaBlog.Location = New System.Drawing.Point(39, 19)
        Me.cbInviaBlog.Name = "cbInviaBlog"
        Me.cbInviaBlog.Size = New System.Drawing.Size(120, 17)
        Me.cbInviaBlog.TabIndex = 0
        Me.cbInviaBlog.Text = "Invia al Ralravik I-Blog"
        Me.cbInviaBlog.UseVisualStyleBackColor = True
        '
        'lIdBlog
        '
        Me.lIdBlog.Location = New System.Drawing.Point(36, 48)
        Me.lIdBlog.Name = "lIdBlog"
        Me.lIdBlog.Size = New System.Drawing.Size(62, 17)
        Me.lIdBlog.TabIndex = 1
        Me.lIdBlog.Text = "ID del Blog:"
        '
        'lInviaBlog
        '
        Me.lInviaBlog.Location = New System.Drawing.Point(36, 75)
        Me.lInviaBlog.Name = "lInviaBlog"
        Me.lInviaBlog.Size = New System.Drawing.Size(62, 18)
        Me.lInviaBlog.TabIndex = 3
        Me.lInviaBlog.Text = "Invia Ogni"
        '
        'nudBlog
        '
        Me.nudBlog.Location = New System.Drawing.Point(103, 73)
        Me.nudBlog.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.nudBlog.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudBlog.Name = "nudBlog"
        Me.nudBlog.Size = New System.Drawing.Size(64, 20)
        Me.nudBlog.TabIndex = 4
        Me.nudBlog.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'lMinuti
        '
        Me.lMinuti.AutoSize = True
        Me.lMinuti.Location = New System.Drawing.Point(175, 75)
        Me.lMinuti.Name = "lMinuti"
        Me.lMinuti.Size = New System.Drawing.Size(35, 13)
        Me.lMinuti.TabIndex = 5
        Me.lMinuti.Text = "Minuti"
        '
        'nudIDBlog
        '
        Me.nudIDBlog.Location = New System.Drawing.Point(103, 46)
        Me.nudIDBlog.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudIDBlog.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudIDBlog.Name = "nudIDBlog"
        Me.nudIDBlog.Size = New System.Drawing.Size(64, 20)
        Me.nudIDBlog.TabIndex = 6
        Me.nudIDBlog.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'fStatoSistema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(310, 298)
        Me.Controls.Add(Me.gbIblog)
        Me.Controls.Add(Me.gbInvio)
        Me.Controls.Add(Me.cbAttiva)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fStatoSistema"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Invio Stato Del Sistema"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbInvio.ResumeLayout(False)
        Me.gbInvio.PerformLayout()
        CType(Me.nudIntervallo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbIblog.ResumeLayout(False)
        Me.gbIblog.PerformLayout()
        CType(Me.nudBlog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudIDBlog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cbAttiva As System.Windows.Forms.CheckBox
    Friend WithEvents gbInvio As System.Windows.Forms.GroupBox
    Friend WithEvents cbInviaSms As System.Windows.Forms.CheckBox
    Friend WithEvents cbInviaMail As System.Windows.Forms.CheckBox
    Friend WithEvents rbOra As System.Windows.Forms.RadioButton
    Friend WithEvents rbPeriodo As System.Windows.Forms.RadioButton
    Friend WithEvents lOre As System.Windows.Forms.Label
    Friend WithEvents nudIntervallo As System.Windows.Forms.NumericUpDown
    Friend WithEvents dtpOra As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbIblog As System.Windows.Forms.GroupBox
    Friend WithEvents cbInviaBlog As System.Windows.Forms.CheckBox
    Friend WithEvents lMinuti As System.Windows.Forms.Label
    Friend WithEvents nudBlog As System.Windows.Forms.NumericUpDown
    Friend WithEvents lInviaBlog As System.Windows.Forms.Label
    Friend WithEvents lIdBlog As System.Windows.Forms.Label
    Friend WithEvents nudIDBlog As System.Windows.Forms.NumericUpDown

End Class
