' Wires the main MDI window's menus, toolbar and help entries to the routines that open child
' windows, and keeps dynamically built trend and synoptic menus in step with their open forms
' through arrays that share one index. Each trend or synoptic entry's position in the name array
' also indexes its menu item and its form slot, so a lookup by name gives all three. Two
' background loops also live here: one refreshes inputs, saves data and checks alarms every 100
' ms, and the other dispatches queued and scheduled actions. Both loops stop when their global
' stop flag is set, and both report each distinct error only once.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports GestioneUtenti.cUtente
Imports ConfigurazioneCanali
Imports ConfigurazioneCanali.cCanali
Imports ModuloAllarmi
Imports ClassiBase
Imports InvioStato
Imports System.Globalization
Imports HelpLib.basHtmlHelp
Imports WebCam

'-------------------------------------------------------
'Module       : MainForm	
'Description  : MDI Form
'               PROGRAMMA UTENTE 
'Version      : 1.0.0
'Updates      : --/--/---- - First Release
'               05/11/2005 - Add Help
'					11/11/2005 - Pagine Trend non mdi child
'					23/12/2005 - Set min dim
'					27/02/2006 - Allarmi attivi
'					             Stato rete
'					07/03/2006 - Allarmi attivi ; riepilogo automatico top most e/o taschino
'					14/11/2006 - Log allarmi
'					06/01/2007 - Manutenzione
'-------------------------------------------------------
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

#Region " Menu events "

    ''' <summary>
    ''' Like the other plain handlers here, it forwards the click to an opener routine without
    ''' touching the menu's check state.
    ''' </summary>
    Private Sub StatoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatoToolStripMenuItem.Click
        ApriInvioStato()
    End Sub

    Private Sub AllarmiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllarmiToolStripMenuItem.Click
        ApriStoricoAllarmi()
    End Sub

    ''' <summary>
    ''' Runs after the item's own click handling, so the toolbar's visibility copies the item's
    ''' Checked state as it now stands.
    ''' </summary>
    Private Sub ToolBarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBarToolStripMenuItem.Click
        IniziaTimer()
        Me.ToolStrip.Visible = Me.ToolBarToolStripMenuItem.Checked
    End Sub

    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        IniziaTimer()
        Me.StatusStrip.Visible = Me.StatusBarToolStripMenuItem.Checked
    End Sub

    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        IniziaTimer()
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub TileVerticleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        IniziaTimer()
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        IniziaTimer()
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub ArrangeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrangeIconsToolStripMenuItem.Click
        IniziaTimer()
        Me.LayoutMdi(MdiLayout.ArrangeIcons)
    End Sub

    ''' <summary>
    ''' MdiChildren returns an array snapshot, so closing forms inside the loop does not disturb the
    ''' iteration. Synoptic forms closed here still raise FormClosed, which clears their menu check
    ''' through SinClosing.
    ''' </summary>
    Private Sub CloseAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        IniziaTimer()
        Dim ChildForm As Form
        For Each ChildForm In Me.MdiChildren
            ChildForm.Close()
        Next
    End Sub

    Private Sub LogEventiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogEventiToolStripMenuItem.Click
        ApriLogForm()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ApriInfoForm()
    End Sub

    Private Sub MenuAttivazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAttivazione.Click
        IniziaTimer()
        Attiva()
    End Sub

    ''' <summary>
    ''' Disables itself before calling Attiva, so each enabling of the timer gives exactly one
    ''' activation.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        Attiva()
    End Sub

    Private Sub StatisticheIngressiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatisticheIngressiToolStripMenuItem.Click
        ApriStatistiche()
    End Sub

#End Region

#Region " Generic Function "
    
    ''' <summary>
    ''' Linear search over MyNomePagina. The first equal name gives the index shared by MyTSI and
    ''' MyTrendForm, so {"A","B"} with "B" unchecks MyTSI(1) and clears MyTrendForm(1). The form is
    ''' only dropped from the slot, not closed. An unknown name or an empty array changes nothing.
    ''' </summary>
    Public Sub ChiudiTrend(ByVal MyPag As String)
        Dim Indice As Integer = -1
        If MyNomePagina.Length > 0 Then
            For i As Integer = 0 To MyNomePagina.Length - 1
                If MyPag = MyNomePagina(i) Then
                    Indice = i
                    Exit For
                End If
            Next
            If Indice >= 0 Then
                MyTSI(Indice).Checked = False
                MyTrendForm(Indice) = Nothing
            End If
        End If
    End Sub    

    ''' <summary>
    ''' Mirrors ChiudiTrend for synoptics: the first name match in MyNomeSinottico gives the index
    ''' into MySinTSI and MySinForm. It is reached from SinClosing, so the form is already closing
    ''' and only the slot and menu check are reset.
    ''' </summary>
    Public Sub ChiudiSinottico(ByVal MySin As String)
        Dim Indice As Integer = -1
        If MyNomeSinottico.Length > 0 Then
            For i As Integer = 0 To MyNomeSinottico.Length - 1
                If MySin = MyNomeSinottico(i) Then
                    Indice = i
                    Exit For
                End If
            Next
            If Indice >= 0 Then
                MySinTSI(Indice).Checked = False
                MySinForm(Indice) = Nothing
            End If
        End If
    End Sub    

#End Region

#Region " Attiva "

    ''' <summary>
    ''' MyInt is 1-based, so slot MyInt-1 is filled; OnMyClick passes i+1. A new fTrend replaces
    ''' whatever the slot held. The page is looked up by name in ListaPagine.Tipi, and the language
    ''' is applied before Show, so the window first appears already translated.
    ''' </summary>
    Private Sub AttivaPagina(ByVal MyInt As Integer, ByVal MyName As String)

        MyTrendForm(MyInt - 1) = New fTrend
        MyTrendForm(MyInt - 1).MdiParent = Me
        Dim MyPag As cPaginaTrend = ListaPagine.Tipi(MyName)
        MyTrendForm(MyInt - 1).Pagina = MyPag
        MyTrendForm(MyInt - 1).Utente = mUtente
        MyTrendForm(MyInt - 1).AbilitaGruppi = mAbGruppi
        If mLang IsNot Nothing Then
            MyTrendForm(MyInt - 1).UpdateLanguage(mLang)
        End If
        MyTrendForm(MyInt - 1).Show()

    End Sub

#End Region

#Region " TrendMenu "

    ''' <summary>
    ''' Has no Handles clause, so it runs only for menu items attached to it with AddHandler. The
    ''' item's Text is the key into MyNomePagina. The Checked state after the click decides the
    ''' action: checked opens the page, unchecked closes the form at that index. For example, a
    ''' click on the second listed page gives i=1, and AttivaPagina(2) fills slot 1.
    ''' </summary>
    Private Sub OnMyClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MyTSB As ToolStripMenuItem
        Dim MyInt As Integer = -1
        ' Option Strict Off allows this implicit narrowing from Object. A sender that is not a
        ' ToolStripMenuItem fails at run time here.
        MyTSB = sender
        IniziaTimer()
        Dim NomePag As String = MyTSB.Text
        If MyNomePagina.Length > 0 Then
            For i As Integer = 0 To MyNomePagina.Length - 1
                If NomePag = MyNomePagina(i) Then
                    MyInt = i
                    Exit For
                End If
            Next
            If MyInt >= 0 Then
                If MyTSB.Checked Then
                    AttivaPagina(MyInt + 1, NomePag)
                Else
                    MyTrendForm(MyInt).Close()
                    MyTrendForm(MyInt) = Nothing
                End If
            End If
        End If
    End Sub

#End Region

#Region "SinMenu"

    ''' <summary>
    ''' Same flow as OnMyClick for synoptics: the item Text is looked up in MyNomeSinottico, and the
    ''' Checked state chooses between opening and closing the form in the matching MySinForm slot.
    ''' </summary>
    Private Sub OnMySinClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MyTSB As ToolStripMenuItem
        Dim MyInt As Integer = -1
        MyTSB = sender
        IniziaTimer()
        Dim NomeSin As String = MyTSB.Text
        If MyNomeSinottico.Length > 0 Then
            For i As Integer = 0 To MyNomeSinottico.Length - 1
                If NomeSin = MyNomeSinottico(i) Then
                    MyInt = i
                    Exit For
                End If
            Next
            If MyInt >= 0 Then
                If MyTSB.Checked Then
                    AttivaSinottico(MyInt + 1, NomeSin)
                Else
                    MySinForm(MyInt).Close()
                    MySinForm(MyInt) = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' MyInt is 1-based, like in AttivaPagina. Before Show, the form gets its synoptic (looked up
    ''' by name), the user, the input and output lists, the synoptic list, the alarm module, an
    ''' image folder under the application directory and the export folder. Its events are routed to
    ''' this window's handlers. FormClosed goes to SinClosing, so a user-closed window also clears
    ''' its menu check. CaricaSinottico is called only after Show.
    ''' </summary>
    Private Sub AttivaSinottico(ByVal MyInt As Integer, ByVal MyName As String)

        MySinForm(MyInt - 1) = New Modulo_Sinottici.fSinottico
        MySinForm(MyInt - 1).MdiParent = Me
        Dim MySin As Modulo_Sinottici.cSinottico = ListaSinottici.Tipi(MyName)
        MySinForm(MyInt - 1).Sinottico = MySin
        MySinForm(MyInt - 1).Utente = mUtente
        MySinForm(MyInt - 1).AbilitaGruppi = mAbGruppi
        MySinForm(MyInt - 1).Path = My.Application.Info.DirectoryPath & "\Immagini\"
        MySinForm(MyInt - 1).Ingressi = ListaIngressi
        MySinForm(MyInt - 1).Uscite = ListaUscite
        MySinForm(MyInt - 1).Sinottici = ListaSinottici
        MySinForm(MyInt - 1).Allarmi = ModuloAllarmi
        MySinForm(MyInt - 1).ExportDir = UserDir
        If mLang IsNot Nothing Then
            MySinForm(MyInt - 1).UpdateLanguage(mLang)
        End If
        AddHandler MySinForm(MyInt - 1).FormClosed, AddressOf SinClosing
        AddHandler MySinForm(MyInt - 1).ApriImmagine, AddressOf MyRiepilogo_ApriImmagine
        AddHandler MySinForm(MyInt - 1).ApriProcedura, AddressOf MyRiepilogo_ApriProcedura
        AddHandler MySinForm(MyInt - 1).ApriVarie, AddressOf MyRiepilogo_ApriVarie
        AddHandler MySinForm(MyInt - 1).ApriWebCam1, AddressOf MyRiepilogo_ApriWebCam1
        AddHandler MySinForm(MyInt - 1).ApriWebCam2, AddressOf MyRiepilogo_ApriWebCam2
        AddHandler MySinForm(MyInt - 1).ApriRealTime, AddressOf MyRiepilogo_ApriRealTime
        AddHandler MySinForm(MyInt - 1).ApriStorico, AddressOf MyRiepilogo_ApriStorico
        AddHandler MySinForm(MyInt - 1).ApriDispositivo, AddressOf MyRiepilogo_ApriDeviceWindow
        AddHandler MySinForm(MyInt - 1).ApriAllarmi, AddressOf MyRiepilogo_ApriAllarmi
        AddHandler MySinForm(MyInt - 1).ApriSinottico, AddressOf SinApriSinottico
        AddHandler MySinForm(MyInt - 1).EseguiAzione, AddressOf SinEseguiAzione
        MySinForm(MyInt - 1).Show()
        MySinForm(MyInt - 1).CaricaSinottico()

    End Sub

    ''' <summary>
    ''' The closing form's Sinottico.Descrizione is the lookup key. The menu check clears only if
    ''' that description equals the menu name used when the form was opened.
    ''' </summary>
    Private Sub SinClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        IniziaTimer()
        Dim MySin As Modulo_Sinottici.fSinottico
        MySin = sender
        ChiudiSinottico(MySin.Sinottico.Descrizione)
    End Sub

    ''' <summary>
    ''' Scans the whole name list without stopping early. MyInt is the target synoptic SynID, and
    ''' MyIntChiudi is the synoptic of the sending form; on duplicate names the last match wins. An
    ''' open target (menu checked) only gets focus. Otherwise it is opened and its item checked by
    ''' code, which does not raise Click.
    ''' </summary>
    Private Sub SinApriSinottico(ByVal sender As Object, ByVal Chiudi As Boolean, ByVal SynID As String)
        IniziaTimer()
        Dim MySin As Modulo_Sinottici.fSinottico = sender
        Dim MyInt As Integer = -1
        Dim MyIntChiudi As Integer = -1
        If MyNomeSinottico.Length > 0 Then
            For i As Integer = 0 To MyNomeSinottico.Length - 1
                If SynID = MyNomeSinottico(i) Then
                    MyInt = i
                End If
                If MySin.Sinottico.Descrizione = MyNomeSinottico(i) Then
                    MyIntChiudi = i
                End If
            Next
            If MyInt >= 0 Then
                If MySinTSI(MyInt).Checked Then
                    MySinForm(MyInt).Focus()
                Else
                    AttivaSinottico(MyInt + 1, SynID)
                    MySinTSI(MyInt).Checked = True
                End If
            End If
        End If
        ' With Chiudi set, the target takes the sender's screen position and the sender is closed.
        ' Its FormClosed then runs SinClosing, which resets its slot. For example, a synoptic at
        ' index 0 asking for the one at index 2 leaves form 2 where form 0 was.
        If Chiudi Then
            If MyIntChiudi >= 0 Then
                If MyInt >= 0 Then
                    MySinForm(MyInt).Location = MySinForm(MyIntChiudi).Location
                End If
                MySinForm(MyIntChiudi).Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks the action as Tipo "WIN" with the synoptic's description, then disables every
    ''' top-level control on that synoptic. EseguiAzione runs on a thread-pool thread through
    ''' BeginInvoke with id 0, so the UI thread returns at once. The result and any exception are
    ''' never collected because EndInvoke is not called.
    ''' </summary>
    Private Sub SinEseguiAzione(ByVal sender As Object, ByVal Az As cEventoAzione)
        Az.Tipo = "WIN"
        Dim MySin As Modulo_Sinottici.fSinottico = sender
        Az.Descrizione = MySin.Sinottico.Descrizione
        Dim monControllo As Control
        For Each monControllo In MySin.Controls
            monControllo.Enabled = False
        Next
        Dim aad As New AzioneDelegate(AddressOf EseguiAzione)
        aad.BeginInvoke(0, Az, Nothing, Nothing)
    End Sub

#End Region

#Region " Allarmi "

    ''' <summary>
    ''' Checked opens the active-alarm window. Unchecked closes MyAllarmForm and drops the
    ''' reference, so tsAllarmiAttivi_Click later sees Nothing and reopens it.
    ''' </summary>
    Private Sub AllarmiAttiviToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllarmiAttiviToolStripMenuItem.Click
        IniziaTimer()
        If AllarmiAttiviToolStripMenuItem.Checked Then
            ApriAllarmiAttivi()
        Else
            MyAllarmForm.Close()
            MyAllarmForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same toggle for the input summary window held in MyRiepilogo.
    ''' </summary>
    Private Sub RiepilogoIngressiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RiepilogoIngressiToolStripMenuItem.Click
        Dim myTSi As ToolStripMenuItem = sender
        IniziaTimer()
        If myTSi.Checked Then
            ApriRiepilogoIngressi()
        Else
            MyRiepilogo.Close()
            MyRiepilogo = Nothing
        End If
    End Sub

#End Region

#Region " Toolbar events "
    ''' <summary>
    ''' Toolbar buttons forward to the same opener routines as the menus. Unlike most menu handlers,
    ''' these do not call IniziaTimer first.
    ''' </summary>
    Private Sub bLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bLog.Click
        ApriLogForm()
    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
        SalvaVis()
    End Sub

    Private Sub bAzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAzioni.Click
        ApriAzForm()
    End Sub

    Private Sub bConfSms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfSms.Click
        ApriConfSms()
    End Sub

    Private Sub bCarica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCarica.Click
        CaricaVisualizzazione()
    End Sub

    ''' <summary>
    ''' The login prompt is shown only when mAbUtenti is set; otherwise the button does nothing.
    ''' </summary>
    Private Sub bLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bLogout.Click
        If mAbUtenti Then
            Login()
        End If
    End Sub
    Private Sub bConfUtenti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfUtenti.Click
        ApriConfUtenti()
    End Sub

    Private Sub bConfIngr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfIngr.Click
        ApriConfIngressi()
    End Sub
    Private Sub bUscite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUscite.Click
        ApriConfUscite()
    End Sub

    Private Sub ButtonSinottici_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSinottici.Click
        ApriConfSinottici()
    End Sub

    Private Sub bConfTrend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfTrend.Click
        ApriConfTrend()
    End Sub

    Private Sub bConfMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfMail.Click
        ApriConfMail()
    End Sub
    Private Sub tsDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsDatabase.Click
        ApriConfDatabase()
    End Sub
    Private Sub bStato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStato.Click
        ApriInvioStato()
    End Sub
    Private Sub bCascata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCascata.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub
    Private Sub bVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bVertical.Click
        LayoutMdi(MdiLayout.TileVertical)
    End Sub
    Private Sub bHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bHorizontal.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub
    Private Sub bStoricoAna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStoricoAna.Click
        ApriStoricoAna()
    End Sub
    Private Sub bStoricoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStoricoAll.Click
        ApriStoricoAllarmi()
    End Sub
    Private Sub bScadenze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bScadenze.Click
        ApriScadenzeManutenzione()
    End Sub
    Private Sub bStatoIngressiUscite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStatoIngressiUscite.Click
        ApriStatoIngressiUscite()
    End Sub
    Private Sub bInterventi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bInterventi.Click
        ApriInterventiManutenzione()
    End Sub
    Private Sub bConfWeb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfWeb.Click
        ApriConfWebServer()
    End Sub
    Private Sub AltroToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bConfAltro.Click
        ApriConfOthers()
    End Sub

#End Region

#Region " Thread "
    ''' <summary>
    ''' Loop for the input thread. Each 100 ms pass runs IngFunc. About every 2000 ms,
    ''' AggiornaAllarmeGenerale is started asynchronously with the current general-alarm flag, but
    ''' only if no earlier call is still running. notused holds that call's IAsyncResult, so calls
    ''' never overlap.
    ''' </summary>
    Private Sub EseguiMainThread()
        Dim notused As IAsyncResult
        Dim MyTimerT As New Peldedor.Calcara.Threading.Timers.TimerTimeout
        MyTimerT.Start(2000)
        ' A culture name that cannot be built is ignored, and the thread keeps its default
        ' culture.
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo(mCulture)
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(mCulture)
        Catch ex As Exception
        End Try
        Try
            While True
                IngFunc()
                If MyTimerT.Timeout Then
                    MyTimerT.Start()
                    Try
                        Dim MyEx As Boolean = False
                        If notused IsNot Nothing Then
                            If notused.IsCompleted Then
                                MyEx = True
                            End If
                        Else
                            MyEx = True
                        End If
                        If MyEx Then
                            Dim aldel As New AggAllGenDel(AddressOf AggiornaAllarmeGenerale)
                            notused = aldel.BeginInvoke(ModuloAllarmi.IsGeneralAllarm, Nothing, Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                End If
                Thread.Sleep(100)
                ' Checked after each pass, so a stop request takes effect within about one pass.
                ' The flag is reset so the thread can be started again. Exit Sub still runs the
                ' Finally block.
                If gStopIngThr Then
                    gStopIngThr = False
                    Exit Sub
                End If
                ' Cleared only after a pass with no error, so a repeat of the last error is logged
                ' again once a clean pass has happened in between.
                mExMessMainThread = ""
            End While
        Catch ex As Exception
            ' Any exception leaves the loop and ends the thread. Only a message differing from the
            ' last one is logged, and gLog and gReloadAll are raised.
            If Not ex.Message = mExMessMainThread Then
                mExMessMainThread = ex.Message
                WriteAppLog(New Exception, "MainThread " & ex.StackTrace)
                LogMsg(mErrore & " MainThread: " & mExMessMainThread)
                gLog = True
                gReloadAll = True
            End If
        Finally
            ' Runs on both a normal stop and a failure: it zeroes the save and alarm timeouts and
            ' then runs one last IngFunc pass.
            MySalva.TimeoutSalva = 0
            ModuloAllarmi.TimeoutAllarmi = 0
            IngFunc()
        End Try
    End Sub

    ''' <summary>
    ''' One pass of the input work, in order: reload the other settings if flagged, generate (in
    ''' demo mode) or read inputs, save data, then check alarms. Save and alarm failures are
    ''' reported through ExMessage and are logged only when the message changes, so a persistent
    ''' fault writes one entry. A failed settings reload is ignored and retried only when the flag
    ''' is set again.
    ''' </summary>
    Private Sub IngFunc()
        Try
            Try
                If gReloadAltreImp Then
                    gReloadAltreImp = False
                    ' The flag is cleared and gLastValidValue stamped before loading, so a throw
                    ' inside CaricaDati does not retry on every pass.
                    gLastValidValue = Now
                    mAltreImpostazioni.CaricaDati()
                End If
            Catch ex As Exception

            End Try
            If DemoApp Then
                GeneraIngressi()
            Else
                AggiornaIngressi()
            End If
            If Not MySalva.SalvaDati() Then
                If Not mExMessSalva = MySalva.ExMessage Then
                    mExMessSalva = MySalva.ExMessage
                    WriteAppLog(New Exception, "SalvataggioDati " & MySalva.StackTrace)
                    LogMsg(mErrore & " SalvataggioDati: " & mExMessSalva)
                    gLog = True
                End If
            Else
                mExMessSalva = ""
            End If
            If Not ModuloAllarmi.ControlIngAll() Then
                If Not mExMessAll = ModuloAllarmi.ExMessage Then
                    mExMessAll = ModuloAllarmi.ExMessage
                    WriteAppLog(New Exception, "GestioneAllarmi " & ModuloAllarmi.StackTrace)
                    LogMsg(mErrore & " GestioneAllarmi: " & mExMessAll)
                    gLog = True
                End If
            Else
                mExMessAll = ""
            End If
            Try
                ' Raises gAllAtt when new alarms are set to come to the front; errors while
                ' reading these settings are ignored for this pass.
                If mAltreImpostazioni.TopMostAlarms AndAlso ModuloAllarmi.NuovoAllarme Then
                    gAllAtt = True
                End If
            Catch ex As Exception

            End Try

            mExMessMainFunction = ""
        Catch ex As Exception
            If Not ex.Message = mExMessMainFunction Then
                mExMessMainFunction = ex.Message
                WriteAppLog(New Exception, "MainFunction " & ex.StackTrace)
                LogMsg(mErrore & " MainFunction: " & mExMessMainFunction)
                gLog = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Action thread. tmSt, tmDt, AbStato and mDataComm are passed ByRef to AzFunc so the schedules
    ''' it advances persist between passes. mDataComm starts 10 seconds ahead, and tmSt starts at
    ''' now, so the first scheduled action poll runs on the first pass.
    ''' </summary>
    Private Sub EseguiAzioni()
        Dim tmSt As Date
        Dim tmDt As Date
        Dim AbStato As Boolean
        Dim mDataComm As Date
        tmSt = Now
        tmDt = Now
        mDataComm = Now.AddSeconds(10)
        AbStato = False
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo(mCulture)
            Thread.CurrentThread.CurrentUICulture = New CultureInfo(mCulture)
        Catch ex As Exception

        End Try
        Try
            While True
                AzFunc(tmSt, tmDt, AbStato, mDataComm)
                Thread.Sleep(100)
                ' Same stop protocol as the input thread: the flag is reset and the Finally block
                ' still runs.
                If gStopAzThr Then
                    gStopAzThr = False
                    Exit Sub
                End If
                mExMessActionThread = ""
            End While
        Catch ex As Exception
            If Not ex.Message = mExMessActionThread Then
                mExMessActionThread = ex.Message
                WriteAppLog(New Exception, "ActionThread " & ex.StackTrace)
                LogMsg(mErrore & " ActionThread: " & mExMessActionThread)
                gLog = True
                gReloadAll = True
            End If
        Finally
            ' Dispatches anything still queued in CodaAzioni when the thread stops or fails, so
            ' those actions still run.
            Dim Coda As Queue(Of cEventoAzione) = ModuloAllarmi.CodaAzioni
            If Coda.Count > 0 Then
                While Coda.Count > 0
                    Dim Az As cEventoAzione = Coda.Dequeue
                    Dim antFunz As New AzioneDelegate(AddressOf EseguiAzione)
                    antFunz.BeginInvoke(0, Az, Nothing, Nothing)
                End While
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Empties CodaAzioni first, starting each action on a thread-pool thread with id 0. It then
    ''' runs the status, maintenance, running-command and web-command checks. Every ten minutes it
    ''' polls stored actions while ControllaAzioni returns 0; each one is moved ten minutes ahead
    ''' with AggiornaAzione before it is dispatched with its id.
    ''' </summary>
    Private Sub AzFunc(ByRef MyData As Date, ByRef MyDataSt As Date, ByRef AbStato As Boolean, ByRef mDataComm As Date)
        Try
            Dim Coda As Queue(Of cEventoAzione) = ModuloAllarmi.CodaAzioni
            If Coda.Count > 0 Then
                While Coda.Count > 0
                    Dim Az As cEventoAzione = Coda.Dequeue
                    Dim antFunz As New AzioneDelegate(AddressOf EseguiAzione)
                    antFunz.BeginInvoke(0, Az, Nothing, Nothing)
                End While
            End If
            GestioneInvioStato(AbStato, MyDataSt)
            GestioneManutenzione()
            GestioneComandiInEsecuzione()
            GestioneComandiDaWeb(mDataComm)
            ' MyData advances from its previous value, not from Now. After a gap it fires on
            ' consecutive passes until it catches up: at 09:25 with MyData 09:00, it becomes
            ' 09:10, then 09:20, then 09:30.
            If MyData < Now Then
                MyData = MyData.AddMinutes(10)
                While ModuloAllarmi.ControllaAzioni = 0
                    Dim Ev As cEventoAzione = ModuloAllarmi.AzioneDb
                    Dim MyAz As Integer = ModuloAllarmi.IDAzione
                    ModuloAllarmi.AggiornaAzione(MyAz, Now.AddMinutes(10))
                    Dim aad As New AzioneDelegate(AddressOf EseguiAzione)
                    aad.BeginInvoke(MyAz, Ev, Nothing, Nothing)
                End While
            End If
            mExMessActionFunction = ""
        Catch ex As Exception
            ' Errors are logged once per distinct message. This loop's error sets gLog but not
            ' gReloadAll, and the thread continues.
            If Not ex.Message = mExMessActionFunction Then
                mExMessActionFunction = ex.Message
                WriteAppLog(New Exception, "ActionFunction " & ex.StackTrace)
                LogMsg(mErrore & " ActionFunction: " & mExMessActionFunction)
                gLog = True
            End If
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' If the menu is checked and the form exists, the form is restored and focused. If the menu is
    ''' checked but the form is gone, the form is reopened. If the menu is unchecked, the form is
    ''' opened and the item checked. Setting Checked in code does not raise Click, so the menu
    ''' toggle handler does not close it again.
    ''' </summary>
    Private Sub tsRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRiepilogo.Click
        IniziaTimer()
        If RiepilogoIngressiToolStripMenuItem.Checked Then
            If MyRiepilogo Is Nothing Then
                ApriRiepilogoIngressi()
            Else
                MyRiepilogo.WindowState = FormWindowState.Normal
                MyRiepilogo.Focus()
            End If
        Else
            ApriRiepilogoIngressi()
            RiepilogoIngressiToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same open-or-restore logic for the active-alarm window and its menu item.
    ''' </summary>
    Private Sub tsAllarmiAttivi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsAllarmiAttivi.Click
        IniziaTimer()
        If AllarmiAttiviToolStripMenuItem.Checked Then
            If MyAllarmForm Is Nothing Then
                ApriAllarmiAttivi()
            Else
                MyAllarmForm.WindowState = FormWindowState.Normal
                MyAllarmForm.Focus()
            End If
        Else
            ApriAllarmiAttivi()
            AllarmiAttiviToolStripMenuItem.Checked = True
        End If
    End Sub
#Region " Help menu "

    ''' <summary>
    ''' The main window's handle is passed as the help viewer's owner; the help file comes from
    ''' HelpLib.
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        HelpLib.basHtmlHelp.HTMLHelp.OpenTOC(HelpLib.basHtmlHelp.HelpFile, Me.Handle.ToInt32)
    End Sub

    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click
        HelpLib.basHtmlHelp.HTMLHelp.OpenIndex(HelpLib.basHtmlHelp.HelpFile, Me.Handle.ToInt32, "")
    End Sub

    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
        HelpLib.basHtmlHelp.HTMLHelp.OpenSearch(HelpLib.basHtmlHelp.HelpFile, Me.Handle.ToInt32)
    End Sub
    ''' <summary>
    ''' The toolbar help button opens the index view with an empty keyword, the same as the Index
    ''' menu entry.
    ''' </summary>
    Private Sub HelpToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripButton.Click
        HelpLib.basHtmlHelp.HTMLHelp.OpenIndex(HelpLib.basHtmlHelp.HelpFile, Me.Handle.ToInt32, "")
    End Sub
#End Region

    ''' <summary>
    ''' The remaining menu entries forward to the same openers as their matching toolbar buttons.
    ''' </summary>
    Private Sub GestioneScadenzeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneScadenzeToolStripMenuItem.Click
        ApriScadenzeManutenzione()
    End Sub

    Private Sub StatoIngressiUsciteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatoIngressiUsciteToolStripMenuItem.Click
        ApriStatoIngressiUscite()
    End Sub

    Private Sub GestioneInterventiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestioneInterventiToolStripMenuItem.Click
        ApriInterventiManutenzione()
    End Sub

    Private Sub WebServerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebServerToolStripMenuItem.Click
        ApriConfWebServer()
    End Sub

    Private Sub AltroToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AltroToolStripMenuItem.Click
        ApriConfOthers()
    End Sub

End Class
