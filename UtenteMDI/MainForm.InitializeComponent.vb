#Region "Imports"

Imports ClassiBase
Imports System.Drawing.Printing

Imports ClassiGen.CfgGenerale
Imports ClassiGen.CfgComunicazione
Imports ModuloGestioneComandi

Imports ConfigurazioneCanali.cTCPIPCfg

Imports clsDatiComuni
Imports Utility

Imports ClassiGen
Imports ConfigurazioneCanali.cComunicazione
Imports HelpLib
Imports GestioneUtenti

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage
    '--- Windows Form Designer generated code 

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.LogoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CaricaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SalvaVisualizzazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.EsciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfiguraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IngressiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UsciteToolStripMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.PagineTrendToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSinottici = New System.Windows.Forms.ToolStripMenuItem
        Me.MailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SmsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WebServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UtentiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusBarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.AnalogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SinotticiMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RiepilogoIngressiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AllarmiAttiviToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.IngressiAnalogiciToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AllarmiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatisticheIngressiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.DatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AzioniNonEseguiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LogEventiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ManutenzioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GestioneScadenzeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatoIngressiUsciteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GestioneInterventiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AltroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GestioneMagazzinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CALRAVELToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CALRAVELTraceSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CALRAVELTraceEnabledToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GruppiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WindowsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ArrangeIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuAttivazione = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.bLogout = New System.Windows.Forms.ToolStripButton
        Me.bCarica = New System.Windows.Forms.ToolStripButton
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.bConfIngr = New System.Windows.Forms.ToolStripButton
        Me.bUscite = New System.Windows.Forms.ToolStripButton
        Me.bConfTrend = New System.Windows.Forms.ToolStripButton
        Me.ButtonSinottici = New System.Windows.Forms.ToolStripButton
        Me.bConfMail = New System.Windows.Forms.ToolStripButton
        Me.bConfSms = New System.Windows.Forms.ToolStripButton
        Me.bConfWeb = New System.Windows.Forms.ToolStripButton
        Me.bConfUtenti = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.tsRiepilogo = New System.Windows.Forms.ToolStripButton
        Me.tsAllarmiAttivi = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.bStoricoAna = New System.Windows.Forms.ToolStripButton
        Me.bStoricoAll = New System.Windows.Forms.ToolStripButton
        Me.StatisticheToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.tsDatabase = New System.Windows.Forms.ToolStripButton
        Me.bStato = New System.Windows.Forms.ToolStripButton
        Me.bAzioni = New System.Windows.Forms.ToolStripButton
        Me.bLog = New System.Windows.Forms.ToolStripButton
        Me.bScadenze = New System.Windows.Forms.ToolStripButton
        Me.bStatoIngressiUscite = New System.Windows.Forms.ToolStripButton
        Me.bInterventi = New System.Windows.Forms.ToolStripButton
        Me.bConfAltro = New System.Windows.Forms.ToolStripButton
        Me.bMagazzino = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.bCascata = New System.Windows.Forms.ToolStripButton
        Me.bVertical = New System.Windows.Forms.ToolStripButton
        Me.bHorizontal = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.slAllarme = New System.Windows.Forms.ToolStripStatusLabel
        Me.lStato = New System.Windows.Forms.ToolStripStatusLabel
        Me.lUtenti = New System.Windows.Forms.ToolStripStatusLabel
        Me.lGruppi = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.CNetHelpProvider = New System.Windows.Forms.HelpProvider
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip.SuspendLayout()
        Me.ToolStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.CNetHelpProvider.SetHelpKeyword(Me.MenuStrip, "MainForm.htm#MainForm_MenuStrip")
        Me.CNetHelpProvider.SetHelpNavigator(Me.MenuStrip, System.Windows.Forms.HelpNavigator.Topic)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ConfiguraToolStripMenuItem, Me.ViewMenu, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.GruppiToolStripMenuItem, Me.WindowsMenu, Me.HelpMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.MdiWindowListItem = Me.WindowsMenu
        Me.MenuStrip.Name = "MenuStrip"
        Me.CNetHelpProvider.SetShowHelp(Me.MenuStrip, True)
        Me.MenuStrip.Size = New System.Drawing.Size(630, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogoutToolStripMenuItem, Me.CaricaToolStripMenuItem, Me.SalvaVisualizzazioneToolStripMenuItem, Me.ToolStripSeparator3, Me.EsciToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(47, 20)
        Me.ToolStripMenuItem1.Text = "&Azioni"
        '
        'LogoutToolStripMenuItem
        '
        Me.LogoutToolStripMenuItem.Image = CType(resources.GetObject("LogoutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LogoutToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.LogoutToolStripMenuItem.Name = "LogoutToolStripMenuItem"
        Me.LogoutToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.LogoutToolStripMenuItem.Text = "&Logout"
        '
        'CaricaToolStripMenuItem
        '
        Me.CaricaToolStripMenuItem.Image = CType(resources.GetObject("CaricaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CaricaToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.CaricaToolStripMenuItem.Name = "CaricaToolStripMenuItem"
        Me.CaricaToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.CaricaToolStripMenuItem.Text = "&Carica Visualizzazione"
        '
        'SalvaVisualizzazioneToolStripMenuItem
        '
        Me.SalvaVisualizzazioneToolStripMenuItem.Image = CType(resources.GetObject("SalvaVisualizzazioneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SalvaVisualizzazioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.SalvaVisualizzazioneToolStripMenuItem.Name = "SalvaVisualizzazioneToolStripMenuItem"
        Me.SalvaVisualizzazioneToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.SalvaVisualizzazioneToolStripMenuItem.Text = "&Salva Visualizzazione"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(185, 6)
        '
        'EsciToolStripMenuItem
        '
        Me.EsciToolStripMenuItem.Name = "EsciToolStripMenuItem"
        Me.EsciToolStripMenuItem.Size = New System.Drawing.Size(188, 22)
        Me.EsciToolStripMenuItem.Text = "&Esci"
        '
        'ConfiguraToolStripMenuItem
        '
        Me.ConfiguraToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IngressiToolStripMenuItem, Me.UsciteToolStripMenu, Me.PagineTrendToolStripMenuItem, Me.MenuSinottici, Me.MailToolStripMenuItem, Me.SmsToolStripMenuItem, Me.WebServerToolStripMenuItem, Me.UtentiToolStripMenuItem})
        Me.ConfiguraToolStripMenuItem.Name = "ConfiguraToolStripMenuItem"
        Me.ConfiguraToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.ConfiguraToolStripMenuItem.Text = "&Configura"
        '
        'IngressiToolStripMenuItem
        '
        Me.IngressiToolStripMenuItem.Image = CType(resources.GetObject("IngressiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IngressiToolStripMenuItem.Name = "IngressiToolStripMenuItem"
        Me.IngressiToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.IngressiToolStripMenuItem.Text = "&Ingressi"
        '
        'UsciteToolStripMenu
        '
        Me.UsciteToolStripMenu.Image = CType(resources.GetObject("UsciteToolStripMenu.Image"), System.Drawing.Image)
        Me.UsciteToolStripMenu.Name = "UsciteToolStripMenu"
        Me.UsciteToolStripMenu.Size = New System.Drawing.Size(148, 22)
        Me.UsciteToolStripMenu.Text = "&Uscite"
        '
        'PagineTrendToolStripMenuItem
        '
        Me.PagineTrendToolStripMenuItem.Image = CType(resources.GetObject("PagineTrendToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PagineTrendToolStripMenuItem.Name = "PagineTrendToolStripMenuItem"
        Me.PagineTrendToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.PagineTrendToolStripMenuItem.Text = "&Pagine Trend"
        '
        'MenuSinottici
        '
        Me.MenuSinottici.Image = My.Resources.Resources.services
        Me.MenuSinottici.Name = "MenuSinottici"
        Me.MenuSinottici.Size = New System.Drawing.Size(148, 22)
        Me.MenuSinottici.Text = "Si&nottici"
        '
        'MailToolStripMenuItem
        '
        Me.MailToolStripMenuItem.Image = CType(resources.GetObject("MailToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MailToolStripMenuItem.Name = "MailToolStripMenuItem"
        Me.MailToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.MailToolStripMenuItem.Text = "&Mail"
        '
        'SmsToolStripMenuItem
        '
        Me.SmsToolStripMenuItem.Image = CType(resources.GetObject("SmsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SmsToolStripMenuItem.Name = "SmsToolStripMenuItem"
        Me.SmsToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.SmsToolStripMenuItem.Text = "&Sms"
        '
        'WebServerToolStripMenuItem
        '
        Me.WebServerToolStripMenuItem.Image = CType(resources.GetObject("WebServerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.WebServerToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.WebServerToolStripMenuItem.Name = "WebServerToolStripMenuItem"
        Me.WebServerToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.WebServerToolStripMenuItem.Text = "&Web Server"
        '
        'UtentiToolStripMenuItem
        '
        Me.UtentiToolStripMenuItem.Image = CType(resources.GetObject("UtentiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UtentiToolStripMenuItem.Name = "UtentiToolStripMenuItem"
        Me.UtentiToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.UtentiToolStripMenuItem.Text = "U&tenti"
        '
        'ViewMenu
        '
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolBarToolStripMenuItem, Me.StatusBarToolStripMenuItem, Me.ToolStripSeparator9, Me.AnalogToolStripMenuItem, Me.SinotticiMenuItem, Me.RiepilogoIngressiToolStripMenuItem, Me.AllarmiAttiviToolStripMenuItem})
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Size = New System.Drawing.Size(64, 20)
        Me.ViewMenu.Text = "&Visualizza"
        '
        'ToolBarToolStripMenuItem
        '
        Me.ToolBarToolStripMenuItem.CheckOnClick = True
        Me.ToolBarToolStripMenuItem.Name = "ToolBarToolStripMenuItem"
        Me.ToolBarToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ToolBarToolStripMenuItem.Text = "Barra d&egli strumenti"
        '
        'StatusBarToolStripMenuItem
        '
        Me.StatusBarToolStripMenuItem.CheckOnClick = True
        Me.StatusBarToolStripMenuItem.Name = "StatusBarToolStripMenuItem"
        Me.StatusBarToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.StatusBarToolStripMenuItem.Text = "Barra d&i stato"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(181, 6)
        '
        'AnalogToolStripMenuItem
        '
        Me.AnalogToolStripMenuItem.Name = "AnalogToolStripMenuItem"
        Me.AnalogToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AnalogToolStripMenuItem.Text = "&Pagine Trend"
        '
        'SinotticiMenuItem
        '
        Me.SinotticiMenuItem.Name = "SinotticiMenuItem"
        Me.SinotticiMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.SinotticiMenuItem.Text = "Sinottici"
        '
        'RiepilogoIngressiToolStripMenuItem
        '
        Me.RiepilogoIngressiToolStripMenuItem.CheckOnClick = True
        Me.RiepilogoIngressiToolStripMenuItem.Image = CType(resources.GetObject("RiepilogoIngressiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RiepilogoIngressiToolStripMenuItem.Name = "RiepilogoIngressiToolStripMenuItem"
        Me.RiepilogoIngressiToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RiepilogoIngressiToolStripMenuItem.Text = "&Riepilogo Ingressi"
        '
        'AllarmiAttiviToolStripMenuItem
        '
        Me.AllarmiAttiviToolStripMenuItem.CheckOnClick = True
        Me.AllarmiAttiviToolStripMenuItem.Image = CType(resources.GetObject("AllarmiAttiviToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AllarmiAttiviToolStripMenuItem.Name = "AllarmiAttiviToolStripMenuItem"
        Me.AllarmiAttiviToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AllarmiAttiviToolStripMenuItem.Text = "&Allarmi Attivi"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IngressiAnalogiciToolStripMenuItem, Me.AllarmiToolStripMenuItem, Me.StatisticheIngressiToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(52, 20)
        Me.ToolStripMenuItem2.Text = "&Storico"
        '
        'IngressiAnalogiciToolStripMenuItem
        '
        Me.IngressiAnalogiciToolStripMenuItem.Image = CType(resources.GetObject("IngressiAnalogiciToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IngressiAnalogiciToolStripMenuItem.Name = "IngressiAnalogiciToolStripMenuItem"
        Me.IngressiAnalogiciToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.IngressiAnalogiciToolStripMenuItem.Text = "&Ingressi"
        '
        'AllarmiToolStripMenuItem
        '
        Me.AllarmiToolStripMenuItem.Image = CType(resources.GetObject("AllarmiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AllarmiToolStripMenuItem.Name = "AllarmiToolStripMenuItem"
        Me.AllarmiToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AllarmiToolStripMenuItem.Text = "&Allarmi"
        '
        'StatisticheIngressiToolStripMenuItem
        '
        Me.StatisticheIngressiToolStripMenuItem.Image = CType(resources.GetObject("StatisticheIngressiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StatisticheIngressiToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StatisticheIngressiToolStripMenuItem.Name = "StatisticheIngressiToolStripMenuItem"
        Me.StatisticheIngressiToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.StatisticheIngressiToolStripMenuItem.Text = "&Statistiche Ingressi"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatabaseToolStripMenuItem, Me.StatoToolStripMenuItem, Me.AzioniNonEseguiteToolStripMenuItem, Me.LogEventiToolStripMenuItem, Me.ManutenzioneToolStripMenuItem, Me.AltroToolStripMenuItem, Me.GestioneMagazzinoToolStripMenuItem, Me.CALRAVELToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(65, 20)
        Me.ToolStripMenuItem3.Text = "S&trumenti"
        '
        'DatabaseToolStripMenuItem
        '
        Me.DatabaseToolStripMenuItem.Image = CType(resources.GetObject("DatabaseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        Me.DatabaseToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DatabaseToolStripMenuItem.Text = "&Gestione Database"
        '
        'StatoToolStripMenuItem
        '
        Me.StatoToolStripMenuItem.Image = CType(resources.GetObject("StatoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StatoToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.StatoToolStripMenuItem.Name = "StatoToolStripMenuItem"
        Me.StatoToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.StatoToolStripMenuItem.Text = "G&estione Invio Stato Del Sistema"
        '
        'AzioniNonEseguiteToolStripMenuItem
        '
        Me.AzioniNonEseguiteToolStripMenuItem.Image = CType(resources.GetObject("AzioniNonEseguiteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AzioniNonEseguiteToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.AzioniNonEseguiteToolStripMenuItem.Name = "AzioniNonEseguiteToolStripMenuItem"
        Me.AzioniNonEseguiteToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AzioniNonEseguiteToolStripMenuItem.Text = "&Azioni Non Eseguite"
        '
        'LogEventiToolStripMenuItem
        '
        Me.LogEventiToolStripMenuItem.Image = CType(resources.GetObject("LogEventiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LogEventiToolStripMenuItem.Name = "LogEventiToolStripMenuItem"
        Me.LogEventiToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.LogEventiToolStripMenuItem.Text = "&Log Eventi"
        '
        'ManutenzioneToolStripMenuItem
        '
        Me.ManutenzioneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GestioneScadenzeToolStripMenuItem, Me.StatoIngressiUsciteToolStripMenuItem, Me.GestioneInterventiToolStripMenuItem})
        Me.ManutenzioneToolStripMenuItem.Name = "ManutenzioneToolStripMenuItem"
        Me.ManutenzioneToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.ManutenzioneToolStripMenuItem.Text = "&Manutenzione e Calibrazione"
        '
        'GestioneScadenzeToolStripMenuItem
        '
        Me.GestioneScadenzeToolStripMenuItem.Image = CType(resources.GetObject("GestioneScadenzeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneScadenzeToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GestioneScadenzeToolStripMenuItem.Name = "GestioneScadenzeToolStripMenuItem"
        Me.GestioneScadenzeToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.GestioneScadenzeToolStripMenuItem.Text = "Gestione &Scadenze"
        '
        'StatoIngressiUsciteToolStripMenuItem
        '
        Me.StatoIngressiUsciteToolStripMenuItem.Image = CType(resources.GetObject("StatoIngressiUsciteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.StatoIngressiUsciteToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.StatoIngressiUsciteToolStripMenuItem.Name = "StatoIngressiUsciteToolStripMenuItem"
        Me.StatoIngressiUsciteToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.StatoIngressiUsciteToolStripMenuItem.Text = "S&tato Ingressi/Uscite"
        '
        'GestioneInterventiToolStripMenuItem
        '
        Me.GestioneInterventiToolStripMenuItem.Image = CType(resources.GetObject("GestioneInterventiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneInterventiToolStripMenuItem.Name = "GestioneInterventiToolStripMenuItem"
        Me.GestioneInterventiToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.GestioneInterventiToolStripMenuItem.Text = "Gestione &Interventi"
        '
        'AltroToolStripMenuItem
        '
        Me.AltroToolStripMenuItem.Image = CType(resources.GetObject("AltroToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltroToolStripMenuItem.Name = "AltroToolStripMenuItem"
        Me.AltroToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AltroToolStripMenuItem.Text = "Al&tre Impostazioni"
        '
        'GestioneMagazzinoToolStripMenuItem
        '
        Me.GestioneMagazzinoToolStripMenuItem.Enabled = False
        Me.GestioneMagazzinoToolStripMenuItem.Image = CType(resources.GetObject("GestioneMagazzinoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneMagazzinoToolStripMenuItem.Name = "GestioneMagazzinoToolStripMenuItem"
        Me.GestioneMagazzinoToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.GestioneMagazzinoToolStripMenuItem.Text = "Ge&stione Magazzino"
        '
        'CALRAVELToolStripMenuItem
        '
        Me.CALRAVELToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CALRAVELTraceSettingsToolStripMenuItem, Me.CALRAVELTraceEnabledToolStripMenuItem})
        Me.CALRAVELToolStripMenuItem.Enabled = False
        Me.CALRAVELToolStripMenuItem.Name = "CALRAVELToolStripMenuItem"
        Me.CALRAVELToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.CALRAVELToolStripMenuItem.Text = "Driver"
        '
        'CALRAVELTraceSettingsToolStripMenuItem
        '
        Me.CALRAVELTraceSettingsToolStripMenuItem.CheckOnClick = True
        Me.CALRAVELTraceSettingsToolStripMenuItem.Name = "CALRAVELTraceSettingsToolStripMenuItem"
        Me.CALRAVELTraceSettingsToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.CALRAVELTraceSettingsToolStripMenuItem.Text = "Trace Settings"
        '
        'CALRAVELTraceEnabledToolStripMenuItem
        '
        Me.CALRAVELTraceEnabledToolStripMenuItem.CheckOnClick = True
        Me.CALRAVELTraceEnabledToolStripMenuItem.Name = "CALRAVELTraceEnabledToolStripMenuItem"
        Me.CALRAVELTraceEnabledToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.CALRAVELTraceEnabledToolStripMenuItem.Text = "Trace Enabled"
        '
        'GruppiToolStripMenuItem
        '
        Me.GruppiToolStripMenuItem.Name = "GruppiToolStripMenuItem"
        Me.GruppiToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.GruppiToolStripMenuItem.Text = "&Gruppi"
        Me.GruppiToolStripMenuItem.Visible = False
        '
        'WindowsMenu
        '
        Me.WindowsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.TileVerticalToolStripMenuItem, Me.TileHorizontalToolStripMenuItem, Me.CloseAllToolStripMenuItem, Me.ArrangeIconsToolStripMenuItem})
        Me.WindowsMenu.Name = "WindowsMenu"
        Me.WindowsMenu.Size = New System.Drawing.Size(58, 20)
        Me.WindowsMenu.Text = "&Finestre"
        '
        'CascadeToolStripMenuItem
        '
        Me.CascadeToolStripMenuItem.Image = CType(resources.GetObject("CascadeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CascadeToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.CascadeToolStripMenuItem.Text = "&Sovrapponi"
        '
        'TileVerticalToolStripMenuItem
        '
        Me.TileVerticalToolStripMenuItem.Image = CType(resources.GetObject("TileVerticalToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TileVerticalToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.TileVerticalToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.TileVerticalToolStripMenuItem.Text = "Affianca &verticalmente"
        '
        'TileHorizontalToolStripMenuItem
        '
        Me.TileHorizontalToolStripMenuItem.Image = CType(resources.GetObject("TileHorizontalToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TileHorizontalToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.TileHorizontalToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.TileHorizontalToolStripMenuItem.Text = "Affianca &orizzontalmente"
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.CloseAllToolStripMenuItem.Text = "C&hiudi tutte"
        '
        'ArrangeIconsToolStripMenuItem
        '
        Me.ArrangeIconsToolStripMenuItem.Name = "ArrangeIconsToolStripMenuItem"
        Me.ArrangeIconsToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ArrangeIconsToolStripMenuItem.Text = "&Disponi icone"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.ToolStripSeparator8, Me.MenuAttivazione, Me.ToolStripSeparator7, Me.AboutToolStripMenuItem})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(24, 20)
        Me.HelpMenu.Text = "&?"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.ContentsToolStripMenuItem.Text = "&Sommario"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Image = CType(resources.GetObject("IndexToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IndexToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.IndexToolStripMenuItem.Text = "&Indice"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Image = CType(resources.GetObject("SearchToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SearchToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.SearchToolStripMenuItem.Text = "&Cerca"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(249, 6)
        '
        'MenuAttivazione
        '
        Me.MenuAttivazione.Name = "MenuAttivazione"
        Me.MenuAttivazione.Size = New System.Drawing.Size(252, 22)
        Me.MenuAttivazione.Text = "&Attivazione Prodotto"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(249, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(252, 22)
        Me.AboutToolStripMenuItem.Text = "&Informazioni su Ralravik Telecontrollo"
        '
        'ToolStrip
        '
        Me.CNetHelpProvider.SetHelpKeyword(Me.ToolStrip, "MainForm.htm#MainForm_ToolStrip")
        Me.CNetHelpProvider.SetHelpNavigator(Me.ToolStrip, System.Windows.Forms.HelpNavigator.Topic)
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bLogout, Me.bCarica, Me.SaveToolStripButton, Me.ToolStripSeparator14, Me.bConfIngr, Me.bUscite, Me.bConfTrend, Me.ButtonSinottici, Me.bConfMail, Me.bConfSms, Me.bConfWeb, Me.bConfUtenti, Me.ToolStripSeparator15, Me.tsRiepilogo, Me.tsAllarmiAttivi, Me.ToolStripSeparator10, Me.bStoricoAna, Me.bStoricoAll, Me.StatisticheToolStripButton, Me.ToolStripSeparator16, Me.tsDatabase, Me.bStato, Me.bAzioni, Me.bLog, Me.bScadenze, Me.bStatoIngressiUscite, Me.bInterventi, Me.bConfAltro, Me.bMagazzino, Me.ToolStripSeparator17, Me.bCascata, Me.bVertical, Me.bHorizontal, Me.ToolStripSeparator18, Me.HelpToolStripButton})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.CNetHelpProvider.SetShowHelp(Me.ToolStrip, True)
        Me.ToolStrip.Size = New System.Drawing.Size(630, 25)
        Me.ToolStrip.TabIndex = 6
        Me.ToolStrip.Text = "ToolStrip"
        Me.ToolStrip.Visible = False
        '
        'bLogout
        '
        Me.bLogout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bLogout.Image = CType(resources.GetObject("bLogout.Image"), System.Drawing.Image)
        Me.bLogout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bLogout.Name = "bLogout"
        Me.bLogout.Size = New System.Drawing.Size(23, 22)
        Me.bLogout.Text = "ToolStripButton1"
        Me.bLogout.ToolTipText = "Logout"
        '
        'bCarica
        '
        Me.bCarica.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCarica.Image = CType(resources.GetObject("bCarica.Image"), System.Drawing.Image)
        Me.bCarica.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCarica.Name = "bCarica"
        Me.bCarica.Size = New System.Drawing.Size(23, 22)
        Me.bCarica.Text = "ToolStripButton1"
        Me.bCarica.ToolTipText = "Carica Visualizzazione"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Black
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveToolStripButton.Text = "Salva Visualizzazione"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'bConfIngr
        '
        Me.bConfIngr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfIngr.Image = CType(resources.GetObject("bConfIngr.Image"), System.Drawing.Image)
        Me.bConfIngr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfIngr.Name = "bConfIngr"
        Me.bConfIngr.Size = New System.Drawing.Size(23, 22)
        Me.bConfIngr.Text = "ToolStripButton1"
        Me.bConfIngr.ToolTipText = "Configura Ingressi"
        '
        'bUscite
        '
        Me.bUscite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bUscite.Image = CType(resources.GetObject("bUscite.Image"), System.Drawing.Image)
        Me.bUscite.ImageTransparentColor = System.Drawing.Color.Red
        Me.bUscite.Name = "bUscite"
        Me.bUscite.Size = New System.Drawing.Size(23, 22)
        Me.bUscite.Text = "ToolStripButton1"
        Me.bUscite.ToolTipText = "Configura Uscite"
        '
        'bConfTrend
        '
        Me.bConfTrend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfTrend.Image = CType(resources.GetObject("bConfTrend.Image"), System.Drawing.Image)
        Me.bConfTrend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfTrend.Name = "bConfTrend"
        Me.bConfTrend.Size = New System.Drawing.Size(23, 22)
        Me.bConfTrend.Text = "ToolStripButton2"
        Me.bConfTrend.ToolTipText = "Configura Pagine Trend"
        '
        'ButtonSinottici
        '
        Me.ButtonSinottici.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ButtonSinottici.Image = CType(resources.GetObject("ButtonSinottici.Image"), System.Drawing.Image)
        Me.ButtonSinottici.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonSinottici.Name = "ButtonSinottici"
        Me.ButtonSinottici.Size = New System.Drawing.Size(23, 22)
        Me.ButtonSinottici.Text = "ToolStripButton1"
        Me.ButtonSinottici.ToolTipText = "Configura Sinottici"
        '
        'bConfMail
        '
        Me.bConfMail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfMail.Image = CType(resources.GetObject("bConfMail.Image"), System.Drawing.Image)
        Me.bConfMail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfMail.Name = "bConfMail"
        Me.bConfMail.Size = New System.Drawing.Size(23, 22)
        Me.bConfMail.Text = "ToolStripButton3"
        Me.bConfMail.ToolTipText = "Configura Mail"
        '
        'bConfSms
        '
        Me.bConfSms.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfSms.Image = CType(resources.GetObject("bConfSms.Image"), System.Drawing.Image)
        Me.bConfSms.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfSms.Name = "bConfSms"
        Me.bConfSms.Size = New System.Drawing.Size(23, 22)
        Me.bConfSms.Text = "ToolStripButton4"
        Me.bConfSms.ToolTipText = "Configura Sms"
        '
        'bConfWeb
        '
        Me.bConfWeb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfWeb.Image = CType(resources.GetObject("bConfWeb.Image"), System.Drawing.Image)
        Me.bConfWeb.ImageTransparentColor = System.Drawing.Color.Black
        Me.bConfWeb.Name = "bConfWeb"
        Me.bConfWeb.Size = New System.Drawing.Size(23, 22)
        Me.bConfWeb.Text = "ToolStripButton1"
        Me.bConfWeb.ToolTipText = "Configura Web Server"
        '
        'bConfUtenti
        '
        Me.bConfUtenti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfUtenti.Image = CType(resources.GetObject("bConfUtenti.Image"), System.Drawing.Image)
        Me.bConfUtenti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfUtenti.Name = "bConfUtenti"
        Me.bConfUtenti.Size = New System.Drawing.Size(23, 22)
        Me.bConfUtenti.Text = "ToolStripButton5"
        Me.bConfUtenti.ToolTipText = "Configura Utenti"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 25)
        '
        'tsRiepilogo
        '
        Me.tsRiepilogo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRiepilogo.Image = CType(resources.GetObject("tsRiepilogo.Image"), System.Drawing.Image)
        Me.tsRiepilogo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRiepilogo.Name = "tsRiepilogo"
        Me.tsRiepilogo.Size = New System.Drawing.Size(23, 22)
        Me.tsRiepilogo.Text = "ToolStripButton1"
        Me.tsRiepilogo.ToolTipText = "Visualizza Riepilogo Ingressi"
        '
        'tsAllarmiAttivi
        '
        Me.tsAllarmiAttivi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAllarmiAttivi.Image = CType(resources.GetObject("tsAllarmiAttivi.Image"), System.Drawing.Image)
        Me.tsAllarmiAttivi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAllarmiAttivi.Name = "tsAllarmiAttivi"
        Me.tsAllarmiAttivi.Size = New System.Drawing.Size(23, 22)
        Me.tsAllarmiAttivi.Text = "ToolStripButton2"
        Me.tsAllarmiAttivi.ToolTipText = "Visualizza Allarmi Attivi"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'bStoricoAna
        '
        Me.bStoricoAna.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStoricoAna.Image = CType(resources.GetObject("bStoricoAna.Image"), System.Drawing.Image)
        Me.bStoricoAna.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bStoricoAna.Name = "bStoricoAna"
        Me.bStoricoAna.Size = New System.Drawing.Size(23, 22)
        Me.bStoricoAna.Text = "ToolStripButton2"
        Me.bStoricoAna.ToolTipText = "Storico Ingressi"
        '
        'bStoricoAll
        '
        Me.bStoricoAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStoricoAll.Image = CType(resources.GetObject("bStoricoAll.Image"), System.Drawing.Image)
        Me.bStoricoAll.ImageTransparentColor = System.Drawing.Color.Red
        Me.bStoricoAll.Name = "bStoricoAll"
        Me.bStoricoAll.Size = New System.Drawing.Size(23, 22)
        Me.bStoricoAll.Text = "ToolStripButton1"
        Me.bStoricoAll.ToolTipText = "Storico Allarmi"
        '
        'StatisticheToolStripButton
        '
        Me.StatisticheToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StatisticheToolStripButton.Image = CType(resources.GetObject("StatisticheToolStripButton.Image"), System.Drawing.Image)
        Me.StatisticheToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StatisticheToolStripButton.Name = "StatisticheToolStripButton"
        Me.StatisticheToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.StatisticheToolStripButton.Text = "ToolStripButton1"
        Me.StatisticheToolStripButton.ToolTipText = "Statistiche Ingressi"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 25)
        '
        'tsDatabase
        '
        Me.tsDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDatabase.Image = CType(resources.GetObject("tsDatabase.Image"), System.Drawing.Image)
        Me.tsDatabase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDatabase.Name = "tsDatabase"
        Me.tsDatabase.Size = New System.Drawing.Size(23, 22)
        Me.tsDatabase.Text = "ToolStripButton1"
        Me.tsDatabase.ToolTipText = "Gestione Database"
        '
        'bStato
        '
        Me.bStato.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStato.Image = CType(resources.GetObject("bStato.Image"), System.Drawing.Image)
        Me.bStato.ImageTransparentColor = System.Drawing.Color.Black
        Me.bStato.Name = "bStato"
        Me.bStato.Size = New System.Drawing.Size(23, 22)
        Me.bStato.Text = "ToolStripButton1"
        Me.bStato.ToolTipText = "Invio Stato Del Sistema"
        '
        'bAzioni
        '
        Me.bAzioni.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bAzioni.Image = CType(resources.GetObject("bAzioni.Image"), System.Drawing.Image)
        Me.bAzioni.ImageTransparentColor = System.Drawing.Color.Black
        Me.bAzioni.Name = "bAzioni"
        Me.bAzioni.Size = New System.Drawing.Size(23, 22)
        Me.bAzioni.Text = "ToolStripButton1"
        Me.bAzioni.ToolTipText = "Azioni Non Eseguite"
        '
        'bLog
        '
        Me.bLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bLog.Image = CType(resources.GetObject("bLog.Image"), System.Drawing.Image)
        Me.bLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bLog.Name = "bLog"
        Me.bLog.Size = New System.Drawing.Size(23, 22)
        Me.bLog.Text = "ToolStripButton1"
        Me.bLog.ToolTipText = "Log Eventi"
        '
        'bScadenze
        '
        Me.bScadenze.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bScadenze.Image = CType(resources.GetObject("bScadenze.Image"), System.Drawing.Image)
        Me.bScadenze.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bScadenze.Name = "bScadenze"
        Me.bScadenze.Size = New System.Drawing.Size(23, 22)
        Me.bScadenze.Text = "ToolStripButton3"
        Me.bScadenze.ToolTipText = "Gestione Scadenze Manutenzione"
        '
        'bStatoIngressiUscite
        '
        Me.bStatoIngressiUscite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bStatoIngressiUscite.Image = CType(resources.GetObject("bStatoIngressiUscite.Image"), System.Drawing.Image)
        Me.bStatoIngressiUscite.ImageTransparentColor = System.Drawing.Color.Black
        Me.bStatoIngressiUscite.Name = "bStatoIngressiUscite"
        Me.bStatoIngressiUscite.Size = New System.Drawing.Size(23, 22)
        Me.bStatoIngressiUscite.Text = "ToolStripButton2"
        Me.bStatoIngressiUscite.ToolTipText = "Stato Manutenzione Ingressi/Uscite"
        '
        'bInterventi
        '
        Me.bInterventi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bInterventi.Image = CType(resources.GetObject("bInterventi.Image"), System.Drawing.Image)
        Me.bInterventi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bInterventi.Name = "bInterventi"
        Me.bInterventi.Size = New System.Drawing.Size(23, 22)
        Me.bInterventi.Text = "ToolStripButton1"
        Me.bInterventi.ToolTipText = "Gestione Interventi Manutenzione"
        '
        'bConfAltro
        '
        Me.bConfAltro.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bConfAltro.Image = CType(resources.GetObject("bConfAltro.Image"), System.Drawing.Image)
        Me.bConfAltro.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bConfAltro.Name = "bConfAltro"
        Me.bConfAltro.Size = New System.Drawing.Size(23, 22)
        Me.bConfAltro.Text = "ToolStripButton1"
        Me.bConfAltro.ToolTipText = "Altre Impostazioni"
        '
        'bMagazzino
        '
        Me.bMagazzino.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bMagazzino.Enabled = False
        Me.bMagazzino.Image = CType(resources.GetObject("bMagazzino.Image"), System.Drawing.Image)
        Me.bMagazzino.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bMagazzino.Name = "bMagazzino"
        Me.bMagazzino.Size = New System.Drawing.Size(23, 22)
        Me.bMagazzino.Text = "ToolStripButton1"
        Me.bMagazzino.ToolTipText = "Gestione Magazzino"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator17.Visible = False
        '
        'bCascata
        '
        Me.bCascata.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bCascata.Image = CType(resources.GetObject("bCascata.Image"), System.Drawing.Image)
        Me.bCascata.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bCascata.Name = "bCascata"
        Me.bCascata.Size = New System.Drawing.Size(23, 20)
        Me.bCascata.ToolTipText = "Sovrapponi Finestre"
        Me.bCascata.Visible = False
        '
        'bVertical
        '
        Me.bVertical.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bVertical.Image = CType(resources.GetObject("bVertical.Image"), System.Drawing.Image)
        Me.bVertical.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bVertical.Name = "bVertical"
        Me.bVertical.Size = New System.Drawing.Size(23, 20)
        Me.bVertical.Text = "ToolStripButton1"
        Me.bVertical.ToolTipText = "Affianca Verticalmente Finestre"
        Me.bVertical.Visible = False
        '
        'bHorizontal
        '
        Me.bHorizontal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.bHorizontal.Image = CType(resources.GetObject("bHorizontal.Image"), System.Drawing.Image)
        Me.bHorizontal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.bHorizontal.Name = "bHorizontal"
        Me.bHorizontal.Size = New System.Drawing.Size(23, 20)
        Me.bHorizontal.Text = "ToolStripButton1"
        Me.bHorizontal.ToolTipText = "Affianca Orizzontalmente Finestre"
        Me.bHorizontal.Visible = False
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(6, 25)
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Black
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(23, 20)
        Me.HelpToolStripButton.Text = "?"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator6.Visible = False
        '
        'StatusStrip
        '
        Me.CNetHelpProvider.SetHelpKeyword(Me.StatusStrip, "MainForm.htm#MainForm_StatusStrip")
        Me.CNetHelpProvider.SetHelpNavigator(Me.StatusStrip, System.Windows.Forms.HelpNavigator.Topic)
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slAllarme, Me.lStato, Me.lUtenti, Me.lGruppi})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 0)
        Me.StatusStrip.Name = "StatusStrip"
        Me.CNetHelpProvider.SetShowHelp(Me.StatusStrip, True)
        Me.StatusStrip.Size = New System.Drawing.Size(630, 22)
        Me.StatusStrip.TabIndex = 7
        Me.StatusStrip.Text = "StatusStrip"
        Me.StatusStrip.Visible = False
        '
        'slAllarme
        '
        Me.slAllarme.AutoSize = False
        Me.slAllarme.BackColor = System.Drawing.Color.LimeGreen
        Me.slAllarme.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.slAllarme.Name = "slAllarme"
        Me.slAllarme.Size = New System.Drawing.Size(170, 17)
        Me.slAllarme.Text = "Allarme Generale: OFF"
        '
        'lStato
        '
        Me.lStato.AutoSize = False
        Me.lStato.BorderSides = CType((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lStato.Name = "lStato"
        Me.lStato.Size = New System.Drawing.Size(150, 17)
        '
        'lUtenti
        '
        Me.lUtenti.AutoSize = False
        Me.lUtenti.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lUtenti.Name = "lUtenti"
        Me.lUtenti.Size = New System.Drawing.Size(200, 17)
        '
        'lGruppi
        '
        Me.lGruppi.AutoSize = False
        Me.lGruppi.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.lGruppi.Name = "lGruppi"
        Me.lGruppi.Size = New System.Drawing.Size(200, 17)
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'CNetHelpProvider
        '
        Me.CNetHelpProvider.HelpNamespace = "UtenteMDI.chm"
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 10000
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 453)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.CNetHelpProvider.SetHelpKeyword(Me, "MainForm.htm")
        Me.CNetHelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MainForm"
        Me.CNetHelpProvider.SetShowHelp(Me, True)
        Me.Text = "Ralravik Telecontrollo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
