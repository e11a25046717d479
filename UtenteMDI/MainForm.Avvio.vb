Imports System.Threading
Imports ConfigurazioneCanali
Imports CALRAVEL.Nodes

Partial Public Class MainForm

    ''' <summary>
    ''' Holds the last CALRAVEL node error message that was logged, so _nodes_InfoError can tell a
    ''' repeated error from a new one.
    ''' </summary>
    Private mExMessNodi As String

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        HelpLib.basHtmlHelp.HelpFile = Me.CNetHelpProvider.HelpNamespace
        ' Registry sub-key of the product under HKLM\Software\Ralravik, shared with the web side.
        mAttTitle = "Telecontrollo"
        Inizializzazioni()
        Inizio()
    End Sub

    ''' <summary>
    ''' The fClose window is shown and refreshed first so it paints before Fine blocks while it
    ''' waits for the worker threads to end.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim f As New fClose
        f.Show()
        f.Refresh()
        Fine()
        f.Close()
        LogMsg(mUscProg)
    End Sub

    ''' <summary>
    ''' Loads the configuration, creates the modules the threads use and starts the input and
    ''' action threads. In demo mode the inputs come from cDemo instead of the CALRAVEL nodes.
    ''' </summary>
    Private Sub Inizio()
        Licence.Value.Configure(ListaIngressi)
        ListaIngressi.ConnectionString = ConnStrConf
        ' Carica only logs a failed load, so startup goes on and later modules run with whatever
        ' data did load.
        Carica(ListaIngressi.CaricaDati(), mErrCarIngr, ListaIngressi.ExMessage)
        Licence.Value.Configure(ListaUscite)
        ListaUscite.ConnectionString = ConnStrConf
        Carica(ListaUscite.CaricaDati(), mErrCarUsc, ListaUscite.ExMessage)

        MySalva = New SalvataggioDati.cSalvataggio With {.ConnectionString = ConnStr, .ConnectionStringConf = ConnStrConf}
        Carica(MySalva.CaricaDati(), mErrCarSalva, MySalva.ExMessage)
        ModuloAllarmi = New ModuloAllarmi.cGestioneAllarmi With {.ConnectionString = ConnStrConf}
        ' The language is applied to the alarm module before its data and delays are loaded, and
        ' only when a language is set.
        If mLang IsNot Nothing Then ModuloAllarmi.UpdateLanguage(mLang)
        Carica(ModuloAllarmi.CaricaDati(), mErrCarAll, ModuloAllarmi.ExMessage)
        Carica(ModuloAllarmi.CaricaRitardi(), mErrCarRitAll, ModuloAllarmi.ExMessage)
        Carica(ModuloAllarmi.CaricaRipetizioni(), mErrCarRipAll, ModuloAllarmi.ExMessage)
        mGestioneComandi = New ModuloGestioneComandi.cComandi With {.ConnectionString = ConnStrConf}
        mListaGruppi = New GestioneUtenti.cListaGruppi With {.ConnectionString = ConnStrConf}
        Carica(mListaGruppi.CaricaDati(), mErrCarGr, mListaGruppi.ExMessage)
        mAltreImpostazioni = New cAltreImpostazioni With {.ConnectionString = ConnStrConf}
        Carica(mAltreImpostazioni.CaricaDati(), mErrore, mAltreImpostazioni.ExMessage)
        ' These two mutexes, _MutexCALRAVELAction and mListaComandi must exist before the threads
        ' below start, because EseguiComando takes _MutexCALRAVELAction and adds to mListaComandi.
        mMailMutex = New Mutex
        mSmsMutex = New Mutex
        _MutexCALRAVELAction = New Mutex
        mListaComandi = New List(Of cCommandResult)
        MyMail.ConnectionString = ConnStrConf
        Carica(MyMail.CaricaDati(), mErrCarMail, MyMail.ExMessage)
        MySms.ConnectionString = ConnStrConf
        Carica(MySms.CaricaDati(), mErrCarSms, MySms.ExMessage)
        MyStato.ConnectionString = ConnStrConf
        Carica(MyStato.CaricaDati(), mErrCarStato, MyStato.ExMessage)
        MyListaScad.ConnectionString = ConnStrConf
        ' The maintenance list gets references to the input and output lists, so it must be loaded
        ' after both of them.
        MyListaScad.ListaIngressi = ListaIngressi
        MyListaScad.ListaUscite = ListaUscite
        Carica(MyListaScad.CaricaDati(), mErrCarMan, MyListaScad.ExMessage)

        ' Derived inputs (formula, totalizer) are timed by cDemo in both modes; measured inputs
        ' only in demo mode, otherwise they are read through the CALRAVEL nodes.
        MyDemo = New cDemo
        ' Each channel added to cDemo gets the next phase number. For example, three enabled
        ' derived inputs get phases 0, 1 and 2, in the order ListaIngressi yields them.
        Dim fase As Integer = 0
        For Each ing As cMainIngresso In ListaIngressi.Tipi.Values
            Dim misurato As Boolean = ing.TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO Or ing.TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE
            ' Outside demo mode an enabled analog input is skipped here, because CALRAVEL polls
            ' it. An enabled formula input is added in either mode. A disabled input is never
            ' added.
            If ing.Abilitato AndAlso (DemoApp Or Not misurato) Then
                MyDemo.Tipi.Add(ing.ID, New cDemoCan With {.ID = ing.ID, .Tipo = ing.TipoIngresso, .TempoCampionamento = ing.TempoCampionamento, .DataLogger = ing.DataLogger, .TempoDownload = 1, .Fase = fase})
                fase += 1
            End If
        Next
        ' In demo mode no nodes are created, so _nodes stays Nothing. Fine checks for this before
        ' disposing.
        If Not DemoApp Then CreaNodi()

        ' The stop flags are cleared before the threads start; as background threads they do not
        ' keep the process alive after the form closes.
        gStopIngThr = False
        gStopAzThr = False
        mMainThread = New Thread(AddressOf EseguiMainThread) With {.IsBackground = True}
        mMainThread.Start()
        mThreadAzioni = New Thread(AddressOf EseguiAzioni) With {.IsBackground = True}
        mThreadAzioni.Start()

        CaricaUtenti()
        ' With user management on and no user yet, this is the first login and the menus are not
        ' loaded here. Otherwise a default user gets the administrator setup when needed, and the
        ' menus and view are loaded.
        If mUtente Is Nothing And mAbUtenti Then
            mFirstLogin = True
            Login()
        Else
            If mUtente Is Nothing Or Not mAbUtenti Then
                mUtente = New GestioneUtenti.cUtente
                ConfAmministratore()
                lUtenti.Text = mGestUtDis
            End If
            CaricaMenuGruppi()
            RicaricaVis()
        End If
    End Sub

    ''' <summary>
    ''' One node per configured device and one variable per enabled measured input and enabled
    ''' output. The FullAddress is the CALRAVEL address: driver file and port type, port, model,
    ''' device address and variable ID.
    ''' </summary>
    Private Sub CreaNodi()
        Dim disp As New cListaDispositivi With {.ConnectionString = ConnStrConf}
        Licence.Value.Configure(disp)
        Carica(disp.CaricaDati(), mErrCarDisp, disp.ExMessage)
        _nodes = New CALRAVEL.Nodes.Nodes
        ' gBigPolling starts at zero and ends as the longest sampling time of any polled input.
        gBigPolling = 0
        For Each ing As cMainIngresso In ListaIngressi.Tipi.Values
            CreaVar(ing, disp)
        Next
        For Each usc As cUscita In ListaUscite.Tipi.Values
            CreaVar(usc, disp)
        Next
        ' The nodes go online only after every variable has been added.
        _nodes.Online = True
    End Sub

    ''' <summary>
    ''' The variable of one input or output on the configured device its FullAddress names; only
    ''' inputs are polled, every TempoCampionamento seconds.
    ''' </summary>
    Private Sub CreaVar(ByVal s As cSonda, ByVal disp As cListaDispositivi)
        ' Disabled sensors are skipped. So are types after DIGITALE, which cDemo times instead.
        If Not s.Abilitato Or s.TipoIngresso > cIngresso.TIPO_INGRESSO.DIGITALE Then Return
        Try
            ' The address has five parts: driver file name with the port type as its last digit,
            ' port, device model, device address and variable ID. For example, a first part "Drv3"
            ' gives the file "Drv" and port type 3.
            Dim p() As String = s.FullAddress.Split(CALRAVEL.Globals.Lang.FULL_ADDRESS_SEP)
            If p.Length <> 5 Then Throw New Exception(mIndNull)
            For Each d As cDispositivo In disp.Tipi.Values
                ' Every device matching model, port and address adds a configuration and a
                ' variable. Outputs get no polling interval.
                If d.Modello = p(2) AndAlso d.Porta = p(1) AndAlso d.Indirizzo = p(3) Then
                    Dim cfg As New Drivers.NetConfig
                    cfg.Assembly.FilePath = My.Application.Info.DirectoryPath & IO.Path.DirectorySeparatorChar
                    cfg.Assembly.FileName = p(0).Substring(0, p(0).Length - 1)
                    cfg.Port.Type = CType(CInt(p(0).Substring(p(0).Length - 1)), Drivers.PORT_TYPE)
                    cfg.Port.Address = d.Porta
                    cfg.Simulating = CALRAVELSimulation
                    _nodes.Add(cfg)
                    Dim a As New Vars.VarAddress
                    a.NetConfig = cfg
                    a.DeviceModel = d.Modello
                    a.DeviceAddress = d.Indirizzo
                    a.ID = p(4)
                    Dim v As Vars.Var = _nodes.Add(a)
                    Dim ing As cIngresso = TryCast(s, cIngresso)
                    If ing IsNot Nothing Then
                        v.Interval = ing.TempoCampionamento
                        v.VarMon = Vars.VAR_MON.VM_CHANGED
                        gBigPolling = Math.Max(gBigPolling, ing.TempoCampionamento)
                    End If
                End If
            Next
            ' When no device matched, the variable is missing, so the error is thrown and logged
            ' under the sensor ID.
            If Not _nodes.Vars.Contains(s.FullAddress) Then Throw New Exception(mErrCarDisp)
        Catch ex As Exception
            ' The error is logged for this sensor only, so one bad address does not stop the other
            ' variables from being created.
            LogMsg(mErrCreaVar & s.ID & ": " & ex.Message)
            gLog = True
        End Try
    End Sub

    Private Sub Carica(ByVal Esito As Boolean, ByVal Msg As String, ByVal ExMessage As String)
        If Not Esito Then
            LogMsg(Msg & ExMessage)
            gLog = True
        End If
    End Sub

    ''' <summary>
    ''' Stops the input and action threads (each finishes its pass and resets its flag) and
    ''' disposes the nodes.
    ''' </summary>
    Private Sub Fine()
        ' A flag is raised only for a thread that exists. Ferma then waits until that thread has
        ' ended.
        gStopIngThr = mMainThread IsNot Nothing
        Ferma(mMainThread)
        gStopAzThr = mThreadAzioni IsNot Nothing
        Ferma(mThreadAzioni)
        ' The nodes are taken offline before they are disposed.
        If _nodes IsNot Nothing Then
            _nodes.Online = False
            _nodes.Dispose()
            _nodes = Nothing
        End If
    End Sub

    ''' <summary>
    ''' t is passed ByRef so the caller's thread field is set to Nothing once the thread has joined.
    ''' </summary>
    Private Sub Ferma(ByRef t As Thread)
        ' The threads Invoke on this window, so messages are pumped while waiting.
        While t IsNot Nothing AndAlso Not t.Join(50)
            Application.DoEvents()
        End While
        t = Nothing
    End Sub

    Private Sub CaricaPagine()
        ListaPagine.ConnectionString = ConnStrConf
        Carica(ListaPagine.CaricaDati(), mErrCarPag, ListaPagine.ExMessage)
        CaricaMenu(AnalogToolStripMenuItem, ListaPagine.Tipi.Keys, MyTSI, MyNomePagina, AddressOf OnMyClick)
        ' One trend form slot per page, with the same index as MyTSI. With no pages, ReDim to -1
        ' gives an empty array.
        ReDim MyTrendForm(MyTSI.Length - 1)
    End Sub

    Private Sub CaricaSinottici()
        ListaSinottici.ConnectionString = ConnStrConf
        Carica(ListaSinottici.CaricaDati(), mErrCarSin, ListaSinottici.ExMessage)
        CaricaMenu(SinotticiMenuItem, ListaSinottici.Tipi.Keys, MySinTSI, MyNomeSinottico, AddressOf OnMySinClick)
        ReDim MySinForm(MySinTSI.Length - 1)
    End Sub

    ''' <summary>
    ''' TSI and NomeVoce are rebuilt as parallel arrays, so item i and name i always refer to the
    ''' same entry. An empty name collection leaves the menu empty and both arrays empty.
    ''' </summary>
    Private Sub CaricaMenu(ByVal Voce As ToolStripMenuItem, ByVal Nomi As ICollection, ByRef TSI() As ToolStripMenuItem, ByRef NomeVoce() As String, ByVal Click As EventHandler)
        Voce.DropDownItems.Clear()
        ReDim TSI(Nomi.Count - 1)
        ReDim NomeVoce(Nomi.Count - 1)
        Dim i As Integer = 0
        For Each n As String In Nomi
            NomeVoce(i) = n
            TSI(i) = New ToolStripMenuItem(n) With {.CheckOnClick = True}
            ' All items share one Click handler, which must tell them apart by sender.
            AddHandler TSI(i).Click, Click
            Voce.DropDownItems.Add(TSI(i))
            i += 1
        Next
    End Sub

#Region "Eventi moduli"
    Private Sub _nodes_Info(ByVal sender As Object, ByVal e As InfoNodeEventArgs) Handles _nodes.Info
        LogMsgCALRAVEL("CALRAVEL: " & e.Msg)
    End Sub

    Private Sub _nodes_InfoError(ByVal sender As Object, ByVal e As InfoErrorEventArgs) Handles _nodes.InfoError
        ' A repeating error is logged once.
        If mExMessNodi <> e.Ex.Message Then
            mExMessNodi = e.Ex.Message
            LogMsg(mErrore & " CALRAVEL: " & e.Ex.Message)
        End If
    End Sub

    Private Sub ModuloAllarmi_AllarmeIngresso(ByVal IDIng As String, ByVal All As Boolean) Handles ModuloAllarmi.AllarmeIngresso
        ' An input in alarm turns the general alarm on at once, without waiting for the 2 s check.
        If All Then BeginInvoke(New AggAllGenDel(AddressOf AggiornaAllarmeGenerale), True)
    End Sub

    Private Sub ModuloAllarmi_CambiataAttivi() Handles ModuloAllarmi.CambiataAttivi
        ' BeginInvoke posts the update to the window thread without waiting, so the alarm module
        ' is not blocked while the UI updates.
        BeginInvoke(New AggAllGenDel(AddressOf AggiornaAllarmeGenerale), ModuloAllarmi.IsGeneralAllarm)
    End Sub

    Private Sub ModuloAllarmi_NotificaAzione(ByVal IDIng As String, ByVal All As cIngresso.TIPO_ALLARME, ByVal Az As cIngresso.TIPO_ATTIVITA) Handles ModuloAllarmi.NotificaAzione
        ' Action notifications are logged only in debug mode.
        If Debug Then LogMsg(IDIng & ": " & StringaTipoAllarme(All) & " -> " & StringaTipoAttività(Az))
    End Sub

    Private Sub ModuloAllarmi_Errore(ByVal Msg As String) Handles ModuloAllarmi.Errore
        ' A repeated alarm module error is logged once, like node errors, but it also sets gLog.
        If mExMessAll <> Msg Then
            mExMessAll = Msg
            LogMsg(mErrore & " GestioneAllarmi: " & Msg)
            gLog = True
        End If
    End Sub
#End Region

End Class
