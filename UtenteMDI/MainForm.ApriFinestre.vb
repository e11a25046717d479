' Opens the main window's secondary windows and carries out alarm actions. Most Apri methods call
' IniziaTimer first. If their shared field is still Nothing, they build the window: they give it
' connection strings, user, group flags, export folder and language before Show, then usually call
' CaricaDati. Otherwise they restore and focus the existing one. EseguiAzione routes an action
' record by its activity type to the mail, SMS, command, sound, status or maintenance senders.
' Each sender holds mMailMutex or mSmsMutex for the whole send. On success it deletes the stored
' action when ID is positive; on failure it logs and calls RiprogrammaAzione.
Imports ConfigurazioneCanali
Imports ClassiBase
Imports GestioneUtenti
Imports ModuloAllarmi
Imports RiepilogoIngressi
Imports WebConf
Imports InvioSms
Imports InvioStato
Imports ConfigurazioneDB
Imports StoricoDati
Imports ModuloStatistiche
Imports ManutenzioneSonde


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

    ''' <summary>
    ''' WithEvents lets this class attach Handles clauses to these windows' events. Each field holds
    ''' the one instance that its Apri method reuses while the field is not Nothing.
    ''' </summary>
    Private WithEvents MyAzForm As fAzioni
    Private WithEvents MyScadenzeManutenzioneForm As fScadenze
    Private WithEvents MyStatoIngressiUsciteForm As fStato
    Private WithEvents MyInterventiManutenzioneForm As fManutenzione

    ''' <summary>
    ''' Builds the database configuration window once and passes MyRic to its constructor. With a
    ''' "TRIAL 30 DAYS" licence outside demo mode, MyRic is False and the user is not asked.
    ''' Otherwise the mOpData question decides it. An existing window is only restored and focused.
    ''' </summary>
    Private Sub ApriConfDatabase()
        Dim MyRic As Boolean
        Dim MyMsgRes As MsgBoxResult

        IniziaTimer()

        If MyConfDb Is Nothing Then
            MyRic = False
            ' Both operands are evaluated because And does not short-circuit. The trial check wins
            ' only when DemoApp is False.
            If Licence.Value.Current = "TRIAL 30 DAYS" And DemoApp = False Then
                MyRic = False
            Else
                ' Answering No leaves MyRic False and leaves the other windows open, but the
                ' configuration window is still created below.
                MyMsgRes = MsgBox(mOpData, MsgBoxStyle.Question + MsgBoxStyle.YesNo, mMsgBoxTitle)
                If MyMsgRes = MsgBoxResult.Yes Then
                    MyRic = True
                    ' On Yes, mRicomincia is set and every MDI child is closed before Fine runs.
                    ' Refresh then repaints the emptied main window before the configuration
                    ' window appears.
                    mRicomincia = True
                    Dim MyForm As Form
                    For Each MyForm In Me.MdiChildren
                        MyForm.Close()
                    Next
                    Me.Fine()
                    Me.Refresh()
                End If
            End If

            MyConfDb = New fDimData(MyRic)
            MyConfDb.DataSource = DataSource
            ' The Debug flag picks a fixed development folder. Otherwise MyPath is the Data
            ' subfolder under the executable's startup directory, ending in a backslash.
            If Debug Then
                MyConfDb.MyPath = "C:\VS2005\Telecontrollo Frigoriferi\"
            Else
                MyConfDb.MyPath = Application.StartupPath & "\Data\"
            End If

            If Not mLang Is Nothing Then
                MyConfDb.UpdateLanguage(mLang)
            End If
            ' The window is shown before CaricaDati, so it is visible while its data loads.
            MyConfDb.Show()
            MyConfDb.CaricaDati()
            MyConfDb.Focus()
        Else
            MyConfDb.WindowState = FormWindowState.Normal
            MyConfDb.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Opens the status-sending configuration window, or restores the one already held in
    ''' MyConfStato.
    ''' </summary>
    Private Sub ApriInvioStato()

        IniziaTimer()

        If MyConfStato Is Nothing Then
            MyConfStato = New fStatoSistema()
            MyConfStato.ConnectionString = ConnStrConf
            If Not mLang Is Nothing Then
                MyConfStato.UpdateLanguage(mLang)
            End If
            MyConfStato.Show()
            ' Refresh forces a repaint of the newly shown window before CaricaDati runs on this
            ' same thread.
            MyConfStato.Refresh()
            MyConfStato.CaricaDati()
        Else
            MyConfStato.WindowState = FormWindowState.Normal
            MyConfStato.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Opens the alarm history window with the configuration connection, current user, group flag
    ''' and user export folder. No CaricaDati call is made here after Show.
    ''' </summary>
    Private Sub ApriStoricoAllarmi()

        IniziaTimer()

        If MyAllForm Is Nothing Then
            MyAllForm = New fStoricoAllarmi()
            MyAllForm.ConnectionString = ConnStrConf
            MyAllForm.Utente = Me.mUtente
            MyAllForm.AbilitaGruppi = Me.mAbGruppi
            MyAllForm.ExportDirectory = Me.UserDir

            If Not mLang Is Nothing Then
                MyAllForm.UpdateLanguage(mLang)
            End If

            MyAllForm.Show()
        Else
            MyAllForm.WindowState = FormWindowState.Normal
            MyAllForm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Opens the SMS configuration window for the current user and loads its data after showing it,
    ''' or restores the existing one.
    ''' </summary>
    Private Sub ApriConfSms()

        IniziaTimer()

        If MyConfSms Is Nothing Then
            MyConfSms = New fGestSms
            MyConfSms.ConnectionString = ConnStrConf
            MyConfSms.Utente = mUtente
            If Not mLang Is Nothing Then
                MyConfSms.UpdateLanguage(mLang)
            End If
            MyConfSms.Show()
            MyConfSms.CaricaDati()
        Else

            MyConfSms.WindowState = FormWindowState.Normal
            MyConfSms.Focus()

        End If
    End Sub
    ''' <summary>
    ''' The analog history window receives both connection strings, the page and input lists, the
    ''' user and the data source through its constructor. Group flag and export folder are set
    ''' afterwards.
    ''' </summary>
    Private Sub ApriStoricoAna()

        IniziaTimer()

        If MyAnaForm Is Nothing Then
            MyAnaForm = New fStoricoAna(ConnStr, ListaPagine, ListaIngressi, mUtente, ConnStrConf, DataSource)
            MyAnaForm.AbilitaGruppi = Me.mAbGruppi
            MyAnaForm.ExportDirectory = Me.UserDir
            If Not mLang Is Nothing Then
                MyAnaForm.UpdateLanguage(mLang)
            End If
            MyAnaForm.Show()
        Else
            MyAnaForm.WindowState = FormWindowState.Normal
            MyAnaForm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Opens the statistics window. Language is applied before the connection strings, data source
    ''' and user are assigned, and no separate load call follows Show.
    ''' </summary>
    Private Sub ApriStatistiche()

        IniziaTimer()

        If MyStatisticheForm Is Nothing Then
            MyStatisticheForm = New fStatistiche
            MyStatisticheForm.ExportDir = Me.UserDir
            If Not mLang Is Nothing Then
                MyStatisticheForm.UpdateLanguage(mLang)
            End If
            MyStatisticheForm.ConnectionString = ConnStrConf
            MyStatisticheForm.ConnectionStringData = ConnStr
            MyStatisticheForm.DataSource = DataSource
            MyStatisticheForm.Utente = mUtente
            MyStatisticheForm.Show()
        Else
            MyStatisticheForm.WindowState = FormWindowState.Normal
            MyStatisticheForm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Builds the actions window with a permission flag MyRic computed from the user level. For
    ''' example, with mAbUtenti True and a supervisor, MyRic is False. With an administrator, or
    ''' with mAbUtenti False, MyRic is True.
    ''' </summary>
    Private Sub ApriAzForm()
        Dim MyRic As Boolean

        IniziaTimer()

        If MyAzForm Is Nothing Then

            If mAbUtenti Then
                ' Or evaluates all four comparisons. Any level not listed here, such as
                ' administrator, falls to the Else branch.
                If mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_OPERATORE Or mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_SUPERVISORE Or mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_CALIBRATORE Or mUtente.Livello = cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE Then
                    MyRic = False
                Else
                    MyRic = True
                End If
            Else
                MyRic = True
            End If

            MyAzForm = New fAzioni(ConnStrConf, ModuloAllarmi, MyRic)

            If Not mLang Is Nothing Then
                MyAzForm.UpdateLanguage(mLang)
            End If

            MyAzForm.Show()
            MyAzForm.CaricaDati()
        Else

            MyAzForm.WindowState = FormWindowState.Normal
            MyAzForm.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Opens the user management window and passes gManutenzione so the window knows whether
    ''' maintenance is enabled.
    ''' </summary>
    Private Sub ApriConfUtenti()

        IniziaTimer()

        If MyConfUt Is Nothing Then
            MyConfUt = New fUtenti()
            MyConfUt.ConnectionString = ConnStrConf
            MyConfUt.AbilitaManutenzione = gManutenzione
            If Not mLang Is Nothing Then
                MyConfUt.UpdateLanguage(mLang)
            End If
            MyConfUt.Show()
            MyConfUt.CaricaDati()
        Else
            MyConfUt.WindowState = FormWindowState.Normal
            MyConfUt.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Always creates a new active-alarms window, with no check on MyAllarmForm. Setting MdiParent
    ''' before Show docks it inside this form. ApriAlAttTimer decides whether to call this method.
    ''' </summary>
    Private Sub ApriAllarmiAttivi()

        MyAllarmForm = New fAllarmiAttivi
        MyAllarmForm.ConnectionString = ConnStrConf
        MyAllarmForm.GestioneAllarmi = ModuloAllarmi
        MyAllarmForm.Utente = mUtente
        MyAllarmForm.AbilitaGruppi = Me.mAbGruppi
        If Not mLang Is Nothing Then
            MyAllarmForm.UpdateLanguage(mLang)
        End If
        MyAllarmForm.MdiParent = Me
        MyAllarmForm.Show()
    End Sub

    ''' <summary>
    ''' Uses the menu item's Checked state as the record of whether the active-alarms window is
    ''' open. If checked, the window is restored; otherwise it is created and the item is checked.
    ''' </summary>
    Private Sub ApriAlAttTimer()

        If Me.AllarmiAttiviToolStripMenuItem.Checked Then
            MyAllarmForm.WindowState = FormWindowState.Normal
            MyAllarmForm.Focus()
        Else
            ApriAllarmiAttivi()
            Me.AllarmiAttiviToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh inputs summary window each call and hands it the input list, alarm module,
    ''' group flag and user.
    ''' </summary>
    Private Sub ApriRiepilogoIngressi()

        MyRiepilogo = New fRiepilogo
        MyRiepilogo.Ingressi = ListaIngressi
        MyRiepilogo.Allarmi = ModuloAllarmi
        MyRiepilogo.AbilitaGruppi = mAbGruppi
        MyRiepilogo.Utente = mUtente
        If Not mLang Is Nothing Then
            MyRiepilogo.UpdateLanguage(mLang)
        End If
        MyRiepilogo.MdiParent = Me
        ' Configura runs after the data and MdiParent are set and before Show, so the window is
        ' laid out from those values.
        MyRiepilogo.Configura()
        MyRiepilogo.Show()

    End Sub

    ''' <summary>
    ''' Opens the maintenance deadlines window. Without user management, the window receives a new
    ''' cUtente at administrator level, so it runs with full rights rather than a missing user.
    ''' </summary>
    Private Sub ApriScadenzeManutenzione()

        IniziaTimer()
        If MyScadenzeManutenzioneForm Is Nothing Then
            MyScadenzeManutenzioneForm = New fScadenze
            If Not mLang Is Nothing Then
                MyScadenzeManutenzioneForm.UpdateLanguage(mLang)
            End If
            MyScadenzeManutenzioneForm.ConnectionString = ConnStrConf
            If mAbUtenti Then
                MyScadenzeManutenzioneForm.Utente = mUtente
            Else
                MyScadenzeManutenzioneForm.Utente = New cUtente With {.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE}
            End If
            MyScadenzeManutenzioneForm.Show()
            MyScadenzeManutenzioneForm.CaricaDati()
        Else
            MyScadenzeManutenzioneForm.WindowState = FormWindowState.Normal
            MyScadenzeManutenzioneForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the input/output status window built on the configuration connection. As in
    ''' ApriScadenzeManutenzione, an administrator-level cUtente is supplied when user management is
    ''' off.
    ''' </summary>
    Private Sub ApriStatoIngressiUscite()
        IniziaTimer()
        If MyStatoIngressiUsciteForm Is Nothing Then
            MyStatoIngressiUsciteForm = New fStato(ConnStrConf)
            If Not mLang Is Nothing Then
                MyStatoIngressiUsciteForm.UpdateLanguage(mLang)
            End If
            MyStatoIngressiUsciteForm.AbilitaGruppi = Me.mAbGruppi
            If mAbUtenti Then
                MyStatoIngressiUsciteForm.Utente = mUtente
            Else
                MyStatoIngressiUsciteForm.Utente = New cUtente
                MyStatoIngressiUsciteForm.Utente.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
            End If
            MyStatoIngressiUsciteForm.ExportDir = UserDir
            MyStatoIngressiUsciteForm.Show()
        Else
            MyStatoIngressiUsciteForm.WindowState = FormWindowState.Normal
            MyStatoIngressiUsciteForm.Focus()
        End If
    End Sub

    Private Sub ApriInterventiManutenzione()
        IniziaTimer()
        If MyInterventiManutenzioneForm Is Nothing Then
            MyInterventiManutenzioneForm = New fManutenzione(ConnStrConf)
            If Not mLang Is Nothing Then
                MyInterventiManutenzioneForm.UpdateLanguage(mLang)
            End If
            MyInterventiManutenzioneForm.AbilitaGruppi = Me.mAbGruppi
            If mAbUtenti Then
                MyInterventiManutenzioneForm.Utente = mUtente
            Else
                MyInterventiManutenzioneForm.Utente = New cUtente
                MyInterventiManutenzioneForm.Utente.Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
            End If
            MyInterventiManutenzioneForm.ExportDir = Me.UserDir
            MyInterventiManutenzioneForm.Show()
        Else
            MyInterventiManutenzioneForm.WindowState = FormWindowState.Normal
            MyInterventiManutenzioneForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the web server configuration window, which saves into the application's startup
    ''' directory, then loads its data.
    ''' </summary>
    Private Sub ApriConfWebServer()

        IniziaTimer()

        If MyConfWeb Is Nothing Then
            MyConfWeb = New fConfWeb
            If Not mLang Is Nothing Then
                MyConfWeb.UpdateLanguage(mLang)
            End If
            MyConfWeb.ConnectionString = ConnStrConf
            MyConfWeb.SaveDirectory = Application.StartupPath
            MyConfWeb.Show()
            MyConfWeb.CaricaDati()
        Else
            MyConfWeb.WindowState = FormWindowState.Normal
            MyConfWeb.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Opens the miscellaneous settings window and loads its data after Show, or restores the
    ''' existing one.
    ''' </summary>
    Private Sub ApriConfOthers()

        IniziaTimer()

        If MyConfOthers Is Nothing Then
            MyConfOthers = New fAltro()
            If Not mLang Is Nothing Then
                MyConfOthers.UpdateLanguage(mLang)
            End If
            MyConfOthers.ConnectionString = ConnStrConf
            MyConfOthers.Show()
            MyConfOthers.CaricaDati()
        Else
            MyConfOthers.WindowState = FormWindowState.Normal
            MyConfOthers.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Runs one action. ID is its stored record (0 means none). MyIng starts as an empty
    ''' cMainIngresso, so the senders always get an object even when IDIng is Nothing or not found
    ''' in ListaIngressi.Tipi. Activity types with no Case here are ignored.
    ''' </summary>
    Private Sub EseguiAzione(ByVal ID As Integer, ByVal Az As cEventoAzione)
        Dim MyIng As New cMainIngresso()
        Dim MyDel As AttivaSonoroDel

        If Not Az.IDIng Is Nothing Then
            If ListaIngressi.Tipi.Contains(Az.IDIng) Then
                MyIng = ListaIngressi.Tipi(Az.IDIng)
            End If
        End If

        Select Case Az.Azione
            Case cIngresso.TIPO_ATTIVITA.MAIL
                InviaMail(ID, Az, MyIng)
            Case cIngresso.TIPO_ATTIVITA.SMS
                InviaSms(ID, Az, MyIng)
            Case cIngresso.TIPO_ATTIVITA.MAIL_USCITA
                InviaMailUscita(ID, Az)
            Case cIngresso.TIPO_ATTIVITA.SMS_USCITA
                InviaSmsUscita(ID, Az)
            Case cIngresso.TIPO_ATTIVITA.ALLARME, cIngresso.TIPO_ATTIVITA.ALLARME_AUDIO
                ' For the audio alarm variant at "Inizio", a separate action with ID 0 and type
                ' SONORO is run first. It reaches the sound branch and deletes nothing from the
                ' stored actions.
                If Az.Azione = cIngresso.TIPO_ATTIVITA.ALLARME_AUDIO AndAlso Az.Tipo = "Inizio" Then EseguiAzione(0, New cEventoAzione With {.Azione = cIngresso.TIPO_ATTIVITA.SONORO})
                ' Tagged MAIL / SMS, so a failed send is retried alone and not with the other.
                Az.Azione = cIngresso.TIPO_ATTIVITA.MAIL
                InviaMail(ID, Az, MyIng)
                Az.Azione = cIngresso.TIPO_ATTIVITA.SMS
                InviaSms(ID, Az, MyIng)
            Case cIngresso.TIPO_ATTIVITA.ECC_RELE, cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO, cIngresso.TIPO_ATTIVITA.ECC_RELE2
                If Az.Azione = cIngresso.TIPO_ATTIVITA.ECC_RELE_AUDIO AndAlso Az.Tipo = "Inizio" Then EseguiAzione(0, New cEventoAzione With {.Azione = cIngresso.TIPO_ATTIVITA.SONORO})
                ' Relay actions are rewritten in place. A Tipo of exactly "Fine Relé" becomes
                ' SPEGNI; any other Tipo, including "Inizio", becomes ACCENDI. EseguiComando then
                ' receives the rewritten action.
                Az.Azione = If(Az.Tipo = "Fine Relé", cIngresso.TIPO_ATTIVITA.SPEGNI, cIngresso.TIPO_ATTIVITA.ACCENDI)
                EseguiComando(Az)
            Case cIngresso.TIPO_ATTIVITA.SONORO, cIngresso.TIPO_ATTIVITA.BYPASS_AUDIO
                Try
                    ' Invoke runs AttivaSonoro on the thread that owns this form and waits for it.
                    ' Any exception, such as one from a form without a window handle, is logged
                    ' and not passed on.
                    MyDel = New AttivaSonoroDel(AddressOf AttivaSonoro)
                    Me.Invoke(MyDel)
                Catch ex As Exception
                    LogMsgCALRAVEL("EseguiAzione:" & ex.Message)
                End Try
            Case cIngresso.TIPO_ATTIVITA.COMANDO_DISPOSITIVO, cIngresso.TIPO_ATTIVITA.COMANDO_GRUPPO_DISPOSITIVI, cIngresso.TIPO_ATTIVITA.COMANDO_USCITA, cIngresso.TIPO_ATTIVITA.ACCENDI, cIngresso.TIPO_ATTIVITA.SPEGNI, cIngresso.TIPO_ATTIVITA.PULSE
                EseguiComando(Az)
            Case cIngresso.TIPO_ATTIVITA.INVIO_STATO_EMAIL
                InviaMailStato()
            Case cIngresso.TIPO_ATTIVITA.INVIO_STATO_SMS
                InviaSmsStato()
            Case cIngresso.TIPO_ATTIVITA.INVIO_STATO_BLOG
                InviaBlogStato(Az)
            Case cIngresso.TIPO_ATTIVITA.AVVISO_MANUTENZIONE_MAIL
                InviaMailManut(ID, Az)
            Case cIngresso.TIPO_ATTIVITA.AVVISO_MANUTENZIONE_SMS
                InviaSmsManut(ID, Az)
            Case cIngresso.TIPO_ATTIVITA.RESET_TOTALIZZATORE
                ResetTotalizzatore(Az)
        End Select
    End Sub
    ''' <summary>
    ''' Sends an alarm mail to the groups of MyIng. The text starts from the MyMail.Body template
    ''' and goes through ComponiTestoAllarme with the action and input. Success with ID &gt; 0
    ''' deletes the stored action. A False return or an exception logs the reason and reschedules
    ''' the action.
    ''' </summary>
    Private Sub InviaMail(ByVal ID As Integer, ByVal Az As cEventoAzione, ByVal MyIng As cMainIngresso)
        Dim TestoMail As String
        Dim MyEx As Exception

        TestoMail = ""
        ' WaitOne sits outside the Try, so the Finally only releases a mutex this thread actually
        ' holds. Mutex release must happen on the acquiring thread.
        mMailMutex.WaitOne()
        Try
            TestoMail = MyMail.Body
            ComponiTestoAllarme(TestoMail, Az, MyIng)
            If MyMail.InviaMailAllarme(mAbGruppi, MyIng.Gruppi, TestoMail) Then
                If ID > 0 Then
                    ModuloAllarmi.CancellaAzione(ID)
                End If
            Else
                Me.LogMsg(mInvioMailFal & MyMail.ExMessage)
                RiprogrammaAzione(ID, Az)
            End If
        Catch ex As Exception
            MyEx = ex
            Me.LogMsg(mInvioMailFal & ex.Message)
            RiprogrammaAzione(ID, Az)
        Finally
            mMailMutex.ReleaseMutex()
        End Try

    End Sub
    ''' <summary>
    ''' Sends a mail about an output to that output's groups. The text is Descrizione followed
    ''' directly by Tipo, with no separator. If IDUscita is not in ListaUscite.Tipi, nothing is
    ''' sent, logged or rescheduled, and the stored action stays.
    ''' </summary>
    Private Sub InviaMailUscita(ByVal ID As Integer, ByVal Az As cEventoAzione)
        Dim MyUsc As cUscita
        Dim MyEx As Exception

        mMailMutex.WaitOne()
        Try
            If ListaUscite.Tipi.Contains(Az.IDUscita) Then
                MyUsc = ListaUscite.Tipi(Az.IDUscita)
                If MyMail.InviaMailAllarme(mAbGruppi, MyUsc.Gruppi, Az.Descrizione & Az.Tipo) Then
                    If ID > 0 Then
                        ModuloAllarmi.CancellaAzione(ID)
                    End If
                Else
                    Me.LogMsg(mInvioMailFal & MyMail.ExMessage)
                    RiprogrammaAzione(ID, Az)
                End If
            End If
        Catch ex As Exception
            MyEx = ex
            Me.LogMsg(mInvioMailFal & ex.Message)
            RiprogrammaAzione(ID, Az)
        Finally
            mMailMutex.ReleaseMutex()
        End Try
    End Sub
    ''' <summary>
    ''' Sends a status mail. Two empty arrays and the subject template go to ComponiTestoStato with
    ''' the mail's two format settings, and the results go to InviaMailStato. Failures are only
    ''' logged, since there is no stored action to reschedule.
    ''' </summary>
    Private Sub InviaMailStato()
        Dim TestoMail As String
        Dim MyList() As String
        Dim MyStatoIng() As SortedList
        Dim ex As Exception

        mMailMutex.WaitOne()
        Try
            ReDim MyList(-1)
            ReDim MyStatoIng(-1)
            TestoMail = MyMail.StSogg
            Me.ComponiTestoStato(TestoMail, MyMail.StForRT, MyMail.StForDL, MyList, MyStatoIng)
            ' The empty Then branch means success needs no further step; only the failure path
            ' logs.
            If MyMail.InviaMailStato(mAbGruppi, MyStatoIng, MyList, TestoMail) Then
            Else
                LogMsg(mInvioMailFal & MyMail.ExMessage)
            End If

        Catch e As Exception
            ex = e
            LogMsg(mInvioMailFal & e.Message)
        Finally

            mMailMutex.ReleaseMutex()
        End Try
    End Sub
    ''' <summary>
    ''' SMS counterpart of InviaMail, starting from MySms.Soggetto and guarded by mSmsMutex. A mail
    ''' and an SMS can therefore be in progress at once, but never two SMS sends.
    ''' </summary>
    Private Sub InviaSms(ByVal ID As Integer, ByVal Az As cEventoAzione, ByVal MyIng As cMainIngresso)
        Dim TestoSms As String
        Dim MyEx As Exception

        TestoSms = ""
        mSmsMutex.WaitOne()
        Try
            TestoSms = MySms.Soggetto
            ComponiTestoAllarme(TestoSms, Az, MyIng)
            If MySms.InviaSmsAllarme(mAbGruppi, MyIng.Gruppi, TestoSms) Then
                If ID > 0 Then
                    ModuloAllarmi.CancellaAzione(ID)
                End If
            Else
                Me.LogMsg(mInvioSmsFal & MySms.ExMessage)
                RiprogrammaAzione(ID, Az)
            End If
        Catch ex As Exception
            MyEx = ex
            Me.LogMsg(mInvioSmsFal & ex.Message)
            RiprogrammaAzione(ID, Az)
        Finally
            mSmsMutex.ReleaseMutex()
        End Try

    End Sub
    ''' <summary>
    ''' SMS counterpart of InviaMailUscita. The message is Descrizione alone, without Tipo. An
    ''' unknown output is skipped silently and the stored action stays.
    ''' </summary>
    Private Sub InviaSmsUscita(ByVal ID As Integer, ByVal Az As cEventoAzione)
        Dim MyUsc As cUscita
        Dim MyEx As Exception

        mSmsMutex.WaitOne()
        Try
            If ListaUscite.Tipi.Contains(Az.IDUscita) Then
                MyUsc = ListaUscite.Tipi(Az.IDUscita)
                If MySms.InviaSmsAllarme(mAbGruppi, MyUsc.Gruppi, Az.Descrizione) Then
                    If ID > 0 Then
                        ModuloAllarmi.CancellaAzione(ID)
                    End If
                Else
                    Me.LogMsg(mInvioSmsFal & MySms.ExMessage)
                    RiprogrammaAzione(ID, Az)
                End If
            End If
        Catch ex As Exception
            MyEx = ex
            Me.LogMsg(mInvioSmsFal & ex.Message)
            RiprogrammaAzione(ID, Az)
        Finally
            mSmsMutex.ReleaseMutex()
        End Try


    End Sub
    ''' <summary>
    ''' Builds and sends the status SMS the same way as InviaMailStato, with MySms's subject and
    ''' format settings. Failures are only logged.
    ''' </summary>
    Private Sub InviaSmsStato()
        Dim TestoSms As String
        Dim MyList() As String
        Dim MyStatoIng() As SortedList
        Dim ex As Exception

        mSmsMutex.WaitOne()
        Try
            ReDim MyList(-1)
            ReDim MyStatoIng(-1)
            TestoSms = MySms.StSogg
            Me.ComponiTestoStato(TestoSms, MySms.StForRT, MySms.StForDL, MyList, MyStatoIng)
            If MySms.InviaSmsStato(mAbGruppi, MyStatoIng, MyList, TestoSms) Then
            Else
                LogMsg(mInvioSmsFal & MySms.ExMessage)
            End If
        Catch e As Exception
            ex = e
            LogMsg(mInvioSmsFal & e.Message)
        Finally

            mSmsMutex.ReleaseMutex()
        End Try
    End Sub
    ''' <summary>
    ''' Sends a maintenance notice by mail. Tipo "INGRESSO" looks the target up in ListaIngressi,
    ''' and "USCITA" in ListaUscite. Any other Tipo, or an ID missing from the chosen list, sends
    ''' nothing, though the mutex is still released. Send failures and exceptions reschedule the
    ''' action like the alarm mails.
    ''' </summary>
    Private Sub InviaMailManut(ByVal ID As Integer, ByVal Az As cEventoAzione)
        Dim MyUsc As cUscita
        Dim MyIng As cMainIngresso
        Dim ex As Exception

        mMailMutex.WaitOne()

        Try
            Select Case Az.Tipo
                Case "INGRESSO"
                    If ListaIngressi.Tipi.Contains(Az.IDIng) Then
                        MyIng = ListaIngressi.Tipi(Az.IDIng)
                        If MyMail.InviaMailAllarme(mAbGruppi, MyIng.Gruppi, Az.Descrizione) Then
                            If ID > 0 Then
                                ModuloAllarmi.CancellaAzione(ID)
                            End If
                        Else
                            Me.LogMsg(mInvioMailFal & MyMail.ExMessage)
                            RiprogrammaAzione(ID, Az)
                        End If
                    End If
                Case "USCITA"
                    If ListaUscite.Tipi.Contains(Az.IDUscita) Then
                        MyUsc = ListaUscite.Tipi(Az.IDUscita)
                        If MyMail.InviaMailAllarme(mAbGruppi, MyUsc.Gruppi, Az.Descrizione) Then
                            If ID > 0 Then
                                ModuloAllarmi.CancellaAzione(ID)
                            End If
                        Else
                            Me.LogMsg(mInvioMailFal & MyMail.ExMessage)
                            RiprogrammaAzione(ID, Az)
                        End If
                    End If
            End Select
        Catch e As Exception
            ex = e
            Me.LogMsg(mInvioMailFal & e.Message)
            RiprogrammaAzione(ID, Az)
        Finally

            mMailMutex.ReleaseMutex()
        End Try
    End Sub
End Class
