<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fIngressoDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tcIngresso = New System.Windows.Forms.TabControl
        Me.tpGenerale = New System.Windows.Forms.TabPage
        Me.tpAllarmi = New System.Windows.Forms.TabPage
        Me.tpAltro = New System.Windows.Forms.TabPage
        Me.tpGruppi = New System.Windows.Forms.TabPage
        Me.tpEtichette = New System.Windows.Forms.TabPage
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
        Me.lUM = New System.Windows.Forms.Label
        Me.tbUM = New System.Windows.Forms.TextBox
        Me.lDecimali = New System.Windows.Forms.Label
        Me.nudDecimali = New System.Windows.Forms.NumericUpDown
        Me.lTempoCamp = New System.Windows.Forms.Label
        Me.nudTempoCamp = New System.Windows.Forms.NumericUpDown
        Me.cbDataLogger = New System.Windows.Forms.CheckBox
        Me.lFormula = New System.Windows.Forms.Label
        Me.tbFormula = New System.Windows.Forms.TextBox
        Me.lSorgente = New System.Windows.Forms.Label
        Me.cbSorgente = New System.Windows.Forms.ComboBox
        Me.dgwAllarmi = New System.Windows.Forms.DataGridView
        Me.colSlot = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTipoAll = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colSp = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colRitardo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCriticita = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colAtt1 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colUsc1 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colAtt2 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colUsc2 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.lImmagine = New System.Windows.Forms.Label
        Me.tbImmagine = New System.Windows.Forms.TextBox
        Me.lProcedura = New System.Windows.Forms.Label
        Me.tbProcedura = New System.Windows.Forms.TextBox
        Me.lVarie = New System.Windows.Forms.Label
        Me.tbVarie = New System.Windows.Forms.TextBox
        Me.dgwWebCam = New System.Windows.Forms.DataGridView
        Me.colWcN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcStato = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colWcDevice = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcRate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcUri = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcCred = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colWcUser = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcPwd = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colWcDomain = New System.Windows.Forms.DataGridViewTextBoxColumn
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
        Me.ctlEtichette = New ClassiBase.ucEtichette
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        CType(Me.nudDecimali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTempoCamp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwAllarmi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgwWebCam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrima, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOgni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMTBM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'tcIngresso
        Me.tcIngresso.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tcIngresso.Location = New System.Drawing.Point(8, 8)
        Me.tcIngresso.Size = New System.Drawing.Size(664, 392)
        Me.tcIngresso.Name = "tcIngresso"
        'tpGenerale
        Me.tpGenerale.Text = "Generale"
        Me.tpGenerale.UseVisualStyleBackColor = True
        Me.tpGenerale.Name = "tpGenerale"
        Me.tcIngresso.Controls.Add(Me.tpGenerale)
        'tpAllarmi
        Me.tpAllarmi.Text = "Allarmi"
        Me.tpAllarmi.UseVisualStyleBackColor = True
        Me.tpAllarmi.Name = "tpAllarmi"
        Me.tcIngresso.Controls.Add(Me.tpAllarmi)
        'tpAltro
        Me.tpAltro.Text = "Altro"
        Me.tpAltro.UseVisualStyleBackColor = True
        Me.tpAltro.Name = "tpAltro"
        Me.tcIngresso.Controls.Add(Me.tpAltro)
        'tpGruppi
        Me.tpGruppi.Text = "Gruppi"
        Me.tpGruppi.UseVisualStyleBackColor = True
        Me.tpGruppi.Name = "tpGruppi"
        Me.tcIngresso.Controls.Add(Me.tpGruppi)
        'tpEtichette
        Me.tpEtichette.Text = "Etichette"
        Me.tpEtichette.UseVisualStyleBackColor = True
        Me.tpEtichette.Name = "tpEtichette"
        Me.tcIngresso.Controls.Add(Me.tpEtichette)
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
        Me.tbDescrizione.Size = New System.Drawing.Size(300, 20)
        Me.tbDescrizione.MaxLength = 100
        Me.tbDescrizione.Name = "tbDescrizione"
        Me.tpGenerale.Controls.Add(Me.tbDescrizione)
        'cbAbilitato
        Me.cbAbilitato.AutoSize = True
        Me.cbAbilitato.Location = New System.Drawing.Point(450, 39)
        Me.cbAbilitato.Text = "Abilitato"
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
        Me.tbFullAddress.Size = New System.Drawing.Size(300, 20)
        Me.tbFullAddress.MaxLength = 100
        Me.tbFullAddress.Name = "tbFullAddress"
        Me.tpGenerale.Controls.Add(Me.tbFullAddress)
        'lUM
        Me.lUM.AutoSize = True
        Me.lUM.Location = New System.Drawing.Point(10, 152)
        Me.lUM.Text = "Unità di misura:"
        Me.lUM.Name = "lUM"
        Me.tpGenerale.Controls.Add(Me.lUM)
        'tbUM
        Me.tbUM.Location = New System.Drawing.Point(130, 149)
        Me.tbUM.Size = New System.Drawing.Size(80, 20)
        Me.tbUM.MaxLength = 20
        Me.tbUM.Name = "tbUM"
        Me.tpGenerale.Controls.Add(Me.tbUM)
        'lDecimali
        Me.lDecimali.AutoSize = True
        Me.lDecimali.Location = New System.Drawing.Point(10, 180)
        Me.lDecimali.Text = "Decimali:"
        Me.lDecimali.Name = "lDecimali"
        Me.tpGenerale.Controls.Add(Me.lDecimali)
        'nudDecimali
        Me.nudDecimali.Location = New System.Drawing.Point(130, 178)
        Me.nudDecimali.Size = New System.Drawing.Size(80, 20)
        Me.nudDecimali.Minimum = New Decimal(0)
        Me.nudDecimali.Maximum = New Decimal(6)
        Me.nudDecimali.Name = "nudDecimali"
        Me.tpGenerale.Controls.Add(Me.nudDecimali)
        'lTempoCamp
        Me.lTempoCamp.AutoSize = True
        Me.lTempoCamp.Location = New System.Drawing.Point(10, 208)
        Me.lTempoCamp.Text = "Campionamento (s):"
        Me.lTempoCamp.Name = "lTempoCamp"
        Me.tpGenerale.Controls.Add(Me.lTempoCamp)
        'nudTempoCamp
        Me.nudTempoCamp.Location = New System.Drawing.Point(130, 206)
        Me.nudTempoCamp.Size = New System.Drawing.Size(80, 20)
        Me.nudTempoCamp.Minimum = New Decimal(1)
        Me.nudTempoCamp.Maximum = New Decimal(86400)
        Me.nudTempoCamp.Name = "nudTempoCamp"
        Me.tpGenerale.Controls.Add(Me.nudTempoCamp)
        'cbDataLogger
        Me.cbDataLogger.AutoSize = True
        Me.cbDataLogger.Location = New System.Drawing.Point(130, 234)
        Me.cbDataLogger.Text = "Data logger"
        Me.cbDataLogger.Name = "cbDataLogger"
        Me.tpGenerale.Controls.Add(Me.cbDataLogger)
        'lFormula
        Me.lFormula.AutoSize = True
        Me.lFormula.Location = New System.Drawing.Point(10, 264)
        Me.lFormula.Text = "Formula:"
        Me.lFormula.Name = "lFormula"
        Me.tpGenerale.Controls.Add(Me.lFormula)
        'tbFormula
        Me.tbFormula.Location = New System.Drawing.Point(130, 261)
        Me.tbFormula.Size = New System.Drawing.Size(490, 20)
        Me.tbFormula.MaxLength = 500
        Me.tbFormula.Name = "tbFormula"
        Me.tpGenerale.Controls.Add(Me.tbFormula)
        'lSorgente
        Me.lSorgente.AutoSize = True
        Me.lSorgente.Location = New System.Drawing.Point(10, 292)
        Me.lSorgente.Text = "Sorgente:"
        Me.lSorgente.Name = "lSorgente"
        Me.tpGenerale.Controls.Add(Me.lSorgente)
        'cbSorgente
        Me.cbSorgente.Location = New System.Drawing.Point(130, 289)
        Me.cbSorgente.Size = New System.Drawing.Size(150, 21)
        Me.cbSorgente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSorgente.Name = "cbSorgente"
        Me.tpGenerale.Controls.Add(Me.cbSorgente)
        'dgwAllarmi
        Me.dgwAllarmi.AllowUserToAddRows = False
        Me.dgwAllarmi.AllowUserToDeleteRows = False
        Me.dgwAllarmi.RowHeadersVisible = False
        Me.dgwAllarmi.Location = New System.Drawing.Point(6, 6)
        Me.dgwAllarmi.Size = New System.Drawing.Size(644, 180)
        Me.dgwAllarmi.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSlot, Me.colTipoAll, Me.colSp, Me.colRitardo, Me.colCriticita, Me.colAtt1, Me.colUsc1, Me.colAtt2, Me.colUsc2})
        Me.dgwAllarmi.Name = "dgwAllarmi"
        Me.tpAllarmi.Controls.Add(Me.dgwAllarmi)
        'colSlot
        Me.colSlot.HeaderText = "N."
        Me.colSlot.Name = "colSlot"
        Me.colSlot.Width = 30
        Me.colSlot.ReadOnly = True
        'colTipoAll
        Me.colTipoAll.HeaderText = "Allarme"
        Me.colTipoAll.Name = "colTipoAll"
        Me.colTipoAll.Width = 60
        'colSp
        Me.colSp.HeaderText = "Soglia"
        Me.colSp.Name = "colSp"
        Me.colSp.Width = 60
        'colRitardo
        Me.colRitardo.HeaderText = "Ritardo (s)"
        Me.colRitardo.Name = "colRitardo"
        Me.colRitardo.Width = 60
        'colCriticita
        Me.colCriticita.HeaderText = "Criticità"
        Me.colCriticita.Name = "colCriticita"
        Me.colCriticita.Width = 90
        'colAtt1
        Me.colAtt1.HeaderText = "Azione 1"
        Me.colAtt1.Name = "colAtt1"
        Me.colAtt1.Width = 90
        'colUsc1
        Me.colUsc1.HeaderText = "Uscita 1"
        Me.colUsc1.Name = "colUsc1"
        Me.colUsc1.Width = 70
        'colAtt2
        Me.colAtt2.HeaderText = "Azione 2"
        Me.colAtt2.Name = "colAtt2"
        Me.colAtt2.Width = 90
        'colUsc2
        Me.colUsc2.HeaderText = "Uscita 2"
        Me.colUsc2.Name = "colUsc2"
        Me.colUsc2.Width = 70
        'lImmagine
        Me.lImmagine.AutoSize = True
        Me.lImmagine.Location = New System.Drawing.Point(10, 12)
        Me.lImmagine.Text = "Immagine:"
        Me.lImmagine.Name = "lImmagine"
        Me.tpAltro.Controls.Add(Me.lImmagine)
        'tbImmagine
        Me.tbImmagine.Location = New System.Drawing.Point(100, 9)
        Me.tbImmagine.Size = New System.Drawing.Size(200, 20)
        Me.tbImmagine.MaxLength = 255
        Me.tbImmagine.Name = "tbImmagine"
        Me.tpAltro.Controls.Add(Me.tbImmagine)
        'lProcedura
        Me.lProcedura.AutoSize = True
        Me.lProcedura.Location = New System.Drawing.Point(10, 40)
        Me.lProcedura.Text = "Procedura:"
        Me.lProcedura.Name = "lProcedura"
        Me.tpAltro.Controls.Add(Me.lProcedura)
        'tbProcedura
        Me.tbProcedura.Location = New System.Drawing.Point(100, 37)
        Me.tbProcedura.Size = New System.Drawing.Size(200, 20)
        Me.tbProcedura.MaxLength = 255
        Me.tbProcedura.Name = "tbProcedura"
        Me.tpAltro.Controls.Add(Me.tbProcedura)
        'lVarie
        Me.lVarie.AutoSize = True
        Me.lVarie.Location = New System.Drawing.Point(10, 68)
        Me.lVarie.Text = "Varie:"
        Me.lVarie.Name = "lVarie"
        Me.tpAltro.Controls.Add(Me.lVarie)
        'tbVarie
        Me.tbVarie.Location = New System.Drawing.Point(100, 65)
        Me.tbVarie.Size = New System.Drawing.Size(200, 20)
        Me.tbVarie.MaxLength = 255
        Me.tbVarie.Name = "tbVarie"
        Me.tpAltro.Controls.Add(Me.tbVarie)
        'dgwWebCam
        Me.dgwWebCam.AllowUserToAddRows = False
        Me.dgwWebCam.AllowUserToDeleteRows = False
        Me.dgwWebCam.RowHeadersVisible = False
        Me.dgwWebCam.Location = New System.Drawing.Point(6, 96)
        Me.dgwWebCam.Size = New System.Drawing.Size(644, 70)
        Me.dgwWebCam.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colWcN, Me.colWcStato, Me.colWcDevice, Me.colWcRate, Me.colWcUri, Me.colWcCred, Me.colWcUser, Me.colWcPwd, Me.colWcDomain})
        Me.dgwWebCam.Name = "dgwWebCam"
        Me.tpAltro.Controls.Add(Me.dgwWebCam)
        'colWcN
        Me.colWcN.HeaderText = "WebCam"
        Me.colWcN.Name = "colWcN"
        Me.colWcN.Width = 50
        Me.colWcN.ReadOnly = True
        'colWcStato
        Me.colWcStato.HeaderText = "Stato"
        Me.colWcStato.Name = "colWcStato"
        Me.colWcStato.Width = 100
        'colWcDevice
        Me.colWcDevice.HeaderText = "Dispositivo"
        Me.colWcDevice.Name = "colWcDevice"
        Me.colWcDevice.Width = 80
        'colWcRate
        Me.colWcRate.HeaderText = "Periodo (ms)"
        Me.colWcRate.Name = "colWcRate"
        Me.colWcRate.Width = 60
        'colWcUri
        Me.colWcUri.HeaderText = "Indirizzo immagine"
        Me.colWcUri.Name = "colWcUri"
        Me.colWcUri.Width = 120
        'colWcCred
        Me.colWcCred.HeaderText = "Credenziali"
        Me.colWcCred.Name = "colWcCred"
        Me.colWcCred.Width = 60
        'colWcUser
        Me.colWcUser.HeaderText = "Utente"
        Me.colWcUser.Name = "colWcUser"
        Me.colWcUser.Width = 60
        'colWcPwd
        Me.colWcPwd.HeaderText = "Password"
        Me.colWcPwd.Name = "colWcPwd"
        Me.colWcPwd.Width = 60
        'colWcDomain
        Me.colWcDomain.HeaderText = "Dominio"
        Me.colWcDomain.Name = "colWcDomain"
        Me.colWcDomain.Width = 60
        'gbManutenzione
        Me.gbManutenzione.Location = New System.Drawing.Point(6, 172)
        Me.gbManutenzione.Size = New System.Drawing.Size(644, 110)
        Me.gbManutenzione.Text = "Manutenzione"
        Me.gbManutenzione.Name = "gbManutenzione"
        Me.tpAltro.Controls.Add(Me.gbManutenzione)
        'cbAbManut
        Me.cbAbManut.AutoSize = True
        Me.cbAbManut.Location = New System.Drawing.Point(10, 20)
        Me.cbAbManut.Text = "Abilita manutenzione"
        Me.cbAbManut.Name = "cbAbManut"
        Me.gbManutenzione.Controls.Add(Me.cbAbManut)
        'cbAbCalibr
        Me.cbAbCalibr.AutoSize = True
        Me.cbAbCalibr.Location = New System.Drawing.Point(10, 46)
        Me.cbAbCalibr.Text = "Abilita calibrazione"
        Me.cbAbCalibr.Name = "cbAbCalibr"
        Me.gbManutenzione.Controls.Add(Me.cbAbCalibr)
        'cbMailManut
        Me.cbMailManut.AutoSize = True
        Me.cbMailManut.Location = New System.Drawing.Point(10, 72)
        Me.cbMailManut.Text = "Avviso via mail"
        Me.cbMailManut.Name = "cbMailManut"
        Me.gbManutenzione.Controls.Add(Me.cbMailManut)
        'cbSmsManut
        Me.cbSmsManut.AutoSize = True
        Me.cbSmsManut.Location = New System.Drawing.Point(180, 72)
        Me.cbSmsManut.Text = "Avviso via sms"
        Me.cbSmsManut.Name = "cbSmsManut"
        Me.gbManutenzione.Controls.Add(Me.cbSmsManut)
        'lPrima
        Me.lPrima.AutoSize = True
        Me.lPrima.Location = New System.Drawing.Point(220, 22)
        Me.lPrima.Text = "Primo avviso (ore prima):"
        Me.lPrima.Name = "lPrima"
        Me.gbManutenzione.Controls.Add(Me.lPrima)
        'nudPrima
        Me.nudPrima.Location = New System.Drawing.Point(380, 20)
        Me.nudPrima.Size = New System.Drawing.Size(80, 20)
        Me.nudPrima.Minimum = New Decimal(0)
        Me.nudPrima.Maximum = New Decimal(8760)
        Me.nudPrima.Name = "nudPrima"
        Me.gbManutenzione.Controls.Add(Me.nudPrima)
        'lOgni
        Me.lOgni.AutoSize = True
        Me.lOgni.Location = New System.Drawing.Point(220, 48)
        Me.lOgni.Text = "Ripeti ogni (ore):"
        Me.lOgni.Name = "lOgni"
        Me.gbManutenzione.Controls.Add(Me.lOgni)
        'nudOgni
        Me.nudOgni.Location = New System.Drawing.Point(380, 46)
        Me.nudOgni.Size = New System.Drawing.Size(80, 20)
        Me.nudOgni.Minimum = New Decimal(1)
        Me.nudOgni.Maximum = New Decimal(8760)
        Me.nudOgni.Name = "nudOgni"
        Me.gbManutenzione.Controls.Add(Me.nudOgni)
        'lMTBM
        Me.lMTBM.AutoSize = True
        Me.lMTBM.Location = New System.Drawing.Point(470, 22)
        Me.lMTBM.Text = "MTBM (giorni):"
        Me.lMTBM.Name = "lMTBM"
        Me.gbManutenzione.Controls.Add(Me.lMTBM)
        'nudMTBM
        Me.nudMTBM.Location = New System.Drawing.Point(560, 20)
        Me.nudMTBM.Size = New System.Drawing.Size(70, 20)
        Me.nudMTBM.Minimum = New Decimal(1)
        Me.nudMTBM.Maximum = New Decimal(3650)
        Me.nudMTBM.Name = "nudMTBM"
        Me.gbManutenzione.Controls.Add(Me.nudMTBM)
        'ctlGruppi
        Me.ctlGruppi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlGruppi.Name = "ctlGruppi"
        Me.tpGruppi.Controls.Add(Me.ctlGruppi)
        'ctlEtichette
        Me.ctlEtichette.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlEtichette.Name = "ctlEtichette"
        Me.tpEtichette.Controls.Add(Me.ctlEtichette)
        'OK_Button
        Me.OK_Button.Location = New System.Drawing.Point(516, 408)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.OK_Button.Name = "OK_Button"
        'Cancel_Button
        Me.Cancel_Button.Location = New System.Drawing.Point(597, 408)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Annulla"
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'fIngressoDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 440)
        Me.Controls.Add(Me.tcIngresso)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "fIngressoDlg"
        Me.Text = "Ingresso"
        CType(Me.nudDecimali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTempoCamp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwAllarmi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgwWebCam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrima, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOgni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMTBM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents tcIngresso As System.Windows.Forms.TabControl
    Friend WithEvents tpGenerale As System.Windows.Forms.TabPage
    Friend WithEvents tpAllarmi As System.Windows.Forms.TabPage
    Friend WithEvents tpAltro As System.Windows.Forms.TabPage
    Friend WithEvents tpGruppi As System.Windows.Forms.TabPage
    Friend WithEvents tpEtichette As System.Windows.Forms.TabPage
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
    Friend WithEvents lUM As System.Windows.Forms.Label
    Friend WithEvents tbUM As System.Windows.Forms.TextBox
    Friend WithEvents lDecimali As System.Windows.Forms.Label
    Friend WithEvents nudDecimali As System.Windows.Forms.NumericUpDown
    Friend WithEvents lTempoCamp As System.Windows.Forms.Label
    Friend WithEvents nudTempoCamp As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbDataLogger As System.Windows.Forms.CheckBox
    Friend WithEvents lFormula As System.Windows.Forms.Label
    Friend WithEvents tbFormula As System.Windows.Forms.TextBox
    Friend WithEvents lSorgente As System.Windows.Forms.Label
    Friend WithEvents cbSorgente As System.Windows.Forms.ComboBox
    Friend WithEvents dgwAllarmi As System.Windows.Forms.DataGridView
    Friend WithEvents colSlot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipoAll As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colSp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRitardo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCriticita As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAtt1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colUsc1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colAtt2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colUsc2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents lImmagine As System.Windows.Forms.Label
    Friend WithEvents tbImmagine As System.Windows.Forms.TextBox
    Friend WithEvents lProcedura As System.Windows.Forms.Label
    Friend WithEvents tbProcedura As System.Windows.Forms.TextBox
    Friend WithEvents lVarie As System.Windows.Forms.Label
    Friend WithEvents tbVarie As System.Windows.Forms.TextBox
    Friend WithEvents dgwWebCam As System.Windows.Forms.DataGridView
    Friend WithEvents colWcN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcStato As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents colWcDevice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcUri As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcCred As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colWcUser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcPwd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colWcDomain As System.Windows.Forms.DataGridViewTextBoxColumn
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
    Friend WithEvents ctlEtichette As ClassiBase.ucEtichette
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
