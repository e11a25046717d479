<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fUscitaDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tcUscita = New System.Windows.Forms.TabControl
        Me.tpGenerale = New System.Windows.Forms.TabPage
        Me.tpGruppi = New System.Windows.Forms.TabPage
        Me.lID = New System.Windows.Forms.Label
        Me.tbID = New System.Windows.Forms.TextBox
        Me.lDescrizione = New System.Windows.Forms.Label
        Me.tbDescrizione = New System.Windows.Forms.TextBox
        Me.cbAbilitato = New System.Windows.Forms.CheckBox
        Me.lTipo = New System.Windows.Forms.Label
        Me.cbTipo = New System.Windows.Forms.ComboBox
        Me.lDispositivo = New System.Windows.Forms.Label
        Me.cbDispositivo = New System.Windows.Forms.ComboBox
        Me.lFullAddress = New System.Windows.Forms.Label
        Me.tbFullAddress = New System.Windows.Forms.TextBox
        Me.cbMailFall = New System.Windows.Forms.CheckBox
        Me.cbSmsFall = New System.Windows.Forms.CheckBox
        Me.lTentativi = New System.Windows.Forms.Label
        Me.nudTentativi = New System.Windows.Forms.NumericUpDown
        Me.gbManutenzione = New System.Windows.Forms.GroupBox
        Me.cbAbManut = New System.Windows.Forms.CheckBox
        Me.cbAbCalibr = New System.Windows.Forms.CheckBox
        Me.cbMailManut = New System.Windows.Forms.CheckBox
        Me.cbSmsManut = New System.Windows.Forms.CheckBox
        Me.lPrima = New System.Windows.Forms.Label
        Me.nudPrima = New System.Windows.Forms.NumericUpDown
        Me.lOgni = New System.Windows.Forms.Label
        Me.nudOgni = New System.Windows.Forms.NumericUpDown
        Me.lMTBM = New System.Windows.Forms.Label
        Me.nudMTBM = New System.Windows.Forms.NumericUpDown
        Me.ctlGruppi = New GestioneUtenti.ucGruppi
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        CType(Me.nudTentativi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrima, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOgni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMTBM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'tcUscita
        Me.tcUscita.Location = New System.Drawing.Point(8, 8)
        Me.tcUscita.Size = New System.Drawing.Size(520, 330)
        Me.tcUscita.Name = "tcUscita"
        'tpGenerale
        Me.tpGenerale.Text = "Generale"
        Me.tpGenerale.UseVisualStyleBackColor = True
        Me.tpGenerale.Name = "tpGenerale"
        Me.tcUscita.Controls.Add(Me.tpGenerale)
        'tpGruppi
        Me.tpGruppi.Text = "Gruppi"
        Me.tpGruppi.UseVisualStyleBackColor = True
        Me.tpGruppi.Name = "tpGruppi"
        Me.tcUscita.Controls.Add(Me.tpGruppi)
        'lID
        Me.lID.AutoSize = True
        Me.lID.Location = New System.Drawing.Point(10, 12)
        Me.lID.Text = "ID:"
        Me.lID.Name = "lID"
        Me.tpGenerale.Controls.Add(Me.lID)
        'tbID
        Me.tbID.Location = New System.Drawing.Point(130, 9)
        Me.tbID.Size = New System.Drawing.Size(150, 20)
        Me.tbID.MaxLength = 20
        Me.tbID.Name = "tbID"
        Me.tpGenerale.Controls.Add(Me.tbID)
        'lDescrizione
        Me.lDescrizione.AutoSize = True
        Me.lDescrizione.Location = New System.Drawing.Point(10, 40)
        Me.lDescrizione.Text = "Descrizione:"
        Me.lDescrizione.Name = "lDescrizione"
        Me.tpGenerale.Controls.Add(Me.lDescrizione)
        'tbDescrizione
        Me.tbDescrizione.Location = New System.Drawing.Point(130, 37)
        Me.tbDescrizione.Size = New System.Drawing.Size(250, 20)
        Me.tbDescrizione.MaxLength = 100
        Me.tbDescrizione.Name = "tbDescrizione"
        Me.tpGenerale.Controls.Add(Me.tbDescrizione)
        'cbAbilitato
        Me.cbAbilitato.AutoSize = True
        Me.cbAbilitato.Location = New System.Drawing.Point(400, 39)
        Me.cbAbilitato.Text = "Abilitata"
        Me.cbAbilitato.Name = "cbAbilitato"
        Me.tpGenerale.Controls.Add(Me.cbAbilitato)
        'lTipo
        Me.lTipo.AutoSize = True
        Me.lTipo.Location = New System.Drawing.Point(10, 68)
        Me.lTipo.Text = "Tipo:"
        Me.lTipo.Name = "lTipo"
        Me.tpGenerale.Controls.Add(Me.lTipo)
        'cbTipo
        Me.cbTipo.Location = New System.Drawing.Point(130, 65)
        Me.cbTipo.Size = New System.Drawing.Size(150, 21)
        Me.cbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipo.Name = "cbTipo"
        Me.tpGenerale.Controls.Add(Me.cbTipo)
        'lDispositivo
        Me.lDispositivo.AutoSize = True
        Me.lDispositivo.Location = New System.Drawing.Point(10, 96)
        Me.lDispositivo.Text = "Dispositivo:"
        Me.lDispositivo.Name = "lDispositivo"
        Me.tpGenerale.Controls.Add(Me.lDispositivo)
        'cbDispositivo
        Me.cbDispositivo.Location = New System.Drawing.Point(130, 93)
        Me.cbDispositivo.Size = New System.Drawing.Size(150, 21)
        Me.cbDispositivo.Name = "cbDispositivo"
        Me.tpGenerale.Controls.Add(Me.cbDispositivo)
        'lFullAddress
        Me.lFullAddress.AutoSize = True
        Me.lFullAddress.Location = New System.Drawing.Point(10, 124)
        Me.lFullAddress.Text = "Indirizzo:"
        Me.lFullAddress.Name = "lFullAddress"
        Me.tpGenerale.Controls.Add(Me.lFullAddress)
        'tbFullAddress
        Me.tbFullAddress.Location = New System.Drawing.Point(130, 121)
        Me.tbFullAddress.Size = New System.Drawing.Size(250, 20)
        Me.tbFullAddress.MaxLength = 100
        Me.tbFullAddress.Name = "tbFullAddress"
        Me.tpGenerale.Controls.Add(Me.tbFullAddress)
        'cbMailFall
        Me.cbMailFall.AutoSize = True
        Me.cbMailFall.Location = New System.Drawing.Point(10, 152)
        Me.cbMailFall.Text = "Mail se il comando fallisce"
        Me.cbMailFall.Name = "cbMailFall"
        Me.tpGenerale.Controls.Add(Me.cbMailFall)
        'cbSmsFall
        Me.cbSmsFall.AutoSize = True
        Me.cbSmsFall.Location = New System.Drawing.Point(250, 152)
        Me.cbSmsFall.Text = "Sms se il comando fallisce"
        Me.cbSmsFall.Name = "cbSmsFall"
        Me.tpGenerale.Controls.Add(Me.cbSmsFall)
        'lTentativi
        Me.lTentativi.AutoSize = True
        Me.lTentativi.Location = New System.Drawing.Point(10, 180)
        Me.lTentativi.Text = "Tentativi per (s):"
        Me.lTentativi.Name = "lTentativi"
        Me.tpGenerale.Controls.Add(Me.lTentativi)
        'nudTentativi
        Me.nudTentativi.Location = New System.Drawing.Point(130, 178)
        Me.nudTentativi.Size = New System.Drawing.Size(80, 20)
        Me.nudTentativi.Minimum = New Decimal(0)
        Me.nudTentativi.Maximum = New Decimal(3600)
        Me.nudTentativi.Name = "nudTentativi"
        Me.tpGenerale.Controls.Add(Me.nudTentativi)
        'gbManutenzione
        Me.gbManutenzione.Location = New System.Drawing.Point(6, 206)
        Me.gbManutenzione.Size = New System.Drawing.Size(500, 94)
        Me.gbManutenzione.Text = "Manutenzione"
        Me.gbManutenzione.Name = "gbManutenzione"
        Me.tpGenerale.Controls.Add(Me.gbManutenzione)
        'cbAbManut
        Me.cbAbManut.AutoSize = True
        Me.cbAbManut.Location = New System.Drawing.Point(10, 20)
        Me.cbAbManut.Text = "Abilita manutenzione"
        Me.cbAbManut.Name = "cbAbManut"
        Me.gbManutenzione.Controls.Add(Me.cbAbManut)
        'cbAbCalibr
        Me.cbAbCalibr.AutoSize = True
        Me.cbAbCalibr.Location = New System.Drawing.Point(10, 44)
        Me.cbAbCalibr.Text = "Abilita calibrazione"
        Me.cbAbCalibr.Name = "cbAbCalibr"
        Me.gbManutenzione.Controls.Add(Me.cbAbCalibr)
        'cbMailManut
        Me.cbMailManut.AutoSize = True
        Me.cbMailManut.Location = New System.Drawing.Point(10, 68)
        Me.cbMailManut.Text = "Avviso via mail"
        Me.cbMailManut.Name = "cbMailManut"
        Me.gbManutenzione.Controls.Add(Me.cbMailManut)
        'cbSmsManut
        Me.cbSmsManut.AutoSize = True
        Me.cbSmsManut.Location = New System.Drawing.Point(150, 68)
        Me.cbSmsManut.Text = "Avviso via sms"
        Me.cbSmsManut.Name = "cbSmsManut"
        Me.gbManutenzione.Controls.Add(Me.cbSmsManut)
        'lPrima
        Me.lPrima.AutoSize = True
        Me.lPrima.Location = New System.Drawing.Point(180, 22)
        Me.lPrima.Text = "Primo avviso (ore):"
        Me.lPrima.Name = "lPrima"
        Me.gbManutenzione.Controls.Add(Me.lPrima)
        'nudPrima
        Me.nudPrima.Location = New System.Drawing.Point(300, 20)
        Me.nudPrima.Size = New System.Drawing.Size(60, 20)
        Me.nudPrima.Minimum = New Decimal(0)
        Me.nudPrima.Maximum = New Decimal(8760)
        Me.nudPrima.Name = "nudPrima"
        Me.gbManutenzione.Controls.Add(Me.nudPrima)
        'lOgni
        Me.lOgni.AutoSize = True
        Me.lOgni.Location = New System.Drawing.Point(180, 46)
        Me.lOgni.Text = "Ripeti ogni (ore):"
        Me.lOgni.Name = "lOgni"
        Me.gbManutenzione.Controls.Add(Me.lOgni)
        'nudOgni
        Me.nudOgni.Location = New System.Drawing.Point(300, 44)
        Me.nudOgni.Size = New System.Drawing.Size(60, 20)
        Me.nudOgni.Minimum = New Decimal(1)
        Me.nudOgni.Maximum = New Decimal(8760)
        Me.nudOgni.Name = "nudOgni"
        Me.gbManutenzione.Controls.Add(Me.nudOgni)
        'lMTBM
        Me.lMTBM.AutoSize = True
        Me.lMTBM.Location = New System.Drawing.Point(370, 22)
        Me.lMTBM.Text = "MTBM (gg):"
        Me.lMTBM.Name = "lMTBM"
        Me.gbManutenzione.Controls.Add(Me.lMTBM)
        'nudMTBM
        Me.nudMTBM.Location = New System.Drawing.Point(440, 20)
        Me.nudMTBM.Size = New System.Drawing.Size(50, 20)
        Me.nudMTBM.Minimum = New Decimal(1)
        Me.nudMTBM.Maximum = New Decimal(3650)
        Me.nudMTBM.Name = "nudMTBM"
        Me.gbManutenzione.Controls.Add(Me.nudMTBM)
        'ctlGruppi
        Me.ctlGruppi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlGruppi.Name = "ctlGruppi"
        Me.tpGruppi.Controls.Add(Me.ctlGruppi)
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(372, 346)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OK_Button.Name = "OK_Button"
        'Cancel_Button
        Me.Cancel_Button.Location = New System.Drawing.Point(453, 346)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Annulla"
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'fUscitaDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(536, 378)
        Me.Controls.Add(Me.tcUscita)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "fUscitaDlg"
        Me.Text = "Uscita"
        CType(Me.nudTentativi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrima, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOgni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMTBM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents tcUscita As System.Windows.Forms.TabControl
    Friend WithEvents tpGenerale As System.Windows.Forms.TabPage
    Friend WithEvents tpGruppi As System.Windows.Forms.TabPage
    Friend WithEvents lID As System.Windows.Forms.Label
    Friend WithEvents tbID As System.Windows.Forms.TextBox
    Friend WithEvents lDescrizione As System.Windows.Forms.Label
    Friend WithEvents tbDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents cbAbilitato As System.Windows.Forms.CheckBox
    Friend WithEvents lTipo As System.Windows.Forms.Label
    Friend WithEvents cbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lDispositivo As System.Windows.Forms.Label
    Friend WithEvents cbDispositivo As System.Windows.Forms.ComboBox
    Friend WithEvents lFullAddress As System.Windows.Forms.Label
    Friend WithEvents tbFullAddress As System.Windows.Forms.TextBox
    Friend WithEvents cbMailFall As System.Windows.Forms.CheckBox
    Friend WithEvents cbSmsFall As System.Windows.Forms.CheckBox
    Friend WithEvents lTentativi As System.Windows.Forms.Label
    Friend WithEvents nudTentativi As System.Windows.Forms.NumericUpDown
    Friend WithEvents gbManutenzione As System.Windows.Forms.GroupBox
    Friend WithEvents cbAbManut As System.Windows.Forms.CheckBox
    Friend WithEvents cbAbCalibr As System.Windows.Forms.CheckBox
    Friend WithEvents cbMailManut As System.Windows.Forms.CheckBox
    Friend WithEvents cbSmsManut As System.Windows.Forms.CheckBox
    Friend WithEvents lPrima As System.Windows.Forms.Label
    Friend WithEvents nudPrima As System.Windows.Forms.NumericUpDown
    Friend WithEvents lOgni As System.Windows.Forms.Label
    Friend WithEvents nudOgni As System.Windows.Forms.NumericUpDown
    Friend WithEvents lMTBM As System.Windows.Forms.Label
    Friend WithEvents nudMTBM As System.Windows.Forms.NumericUpDown
    Friend WithEvents ctlGruppi As GestioneUtenti.ucGruppi
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
