' Polls and runs commands queued from the web interface. It also follows up asynchronous output
' actions until they succeed or their retry window ends, and it drives periodic status reports and
' maintenance deadlines for the main form. GestioneComandiDaWeb takes each pending command from
' mGestioneComandi and routes it by type to a handler. The handler unpacks the positional Args
' array and writes back a numeric outcome with AggiornaComando: 0 for success, a negative value
' for failure, 2 for started. Actions run through EseguiAzione on thread-pool threads via delegate
' BeginInvoke, and GestioneComandiInEsecuzione later inspects the completed entries of
' mListaComandi, retries failures and closes the web or window requests. Each routine logs an
' error only when its text differs from the last one it recorded, and clears that memory after a
' clean run.
Option Strict On
Imports ClassiBase.VariabiliGlobali
Imports ConfigurazioneCanali.VariabiliGlobali
Imports StruttureDati
Imports ClassiBase
Imports ModuloGestioneComandi
Imports ModuloAllarmi
Imports GestioneUtenti
Imports ManutenzioneSonde
Imports System.Web.Mail


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

#Region "Private"
#Region "Web"
    ''' <summary>
    ''' Runs at most about once per second, because iDate is the caller's time of the last pass. The
    ''' Finally block resets iDate to Now even when a handler throws. Commands are taken one at a
    ''' time until ComandoDaEseguire returns zero or less, and a negative value is treated as a read
    ''' failure.
    ''' </summary>
    Private Sub GestioneComandiDaWeb(ByRef iDate As Date)
        If Now > iDate.AddSeconds(1) Then
            Try
                Dim IDCom As Integer
                IDCom = mGestioneComandi.ComandoDaEseguire
                While IDCom > 0
                    Dim iComm As cComando
                    iComm = mGestioneComandi.ComandoAct
                    ' Command types without a case here are ignored by this loop.
                    Select Case iComm.Comando
                        Case cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME
                            AccettazioneAllarmeWeb(iComm)
                        Case cComando.TIPO_COMANDO.TC_CAMBIA_STATO
                            CambiaStatoWeb(iComm)
                        Case cComando.TIPO_COMANDO.TC_REGISTRA_INTERVENTO
                            RegistraInterventoWeb(iComm)
                        Case cComando.TIPO_COMANDO.TC_ESEGUI_AZIONE
                            EseguiAzioneWeb(iComm)
                    End Select
                    IDCom = mGestioneComandi.ComandoDaEseguire
                End While
                If IDCom < 0 Then
                    ' The read error is logged only when its text changes, so a failure that
                    ' persists gives one log entry instead of one per second. A clean read clears
                    ' the remembered text, so a later recurrence is logged again.
                    If mExMessReadComm <> mGestioneComandi.ExMessage Then
                        mExMessReadComm = mGestioneComandi.ExMessage
                        WriteAppLog(New Exception(), "Lettura Comandi Web " & mGestioneComandi.StackTrace)
                        LogMsg(mErrore & " Lettura Comandi Web: " & mExMessReadComm)
                        gLog = True
                    End If
                Else
                    mExMessReadComm = ""
                End If
                ' Reaching this point means no exception escaped the loop, so the next exception
                ' is logged even if it repeats an earlier one.
                mExMessComm = ""
            Catch ex As Exception
                If mExMessComm <> ex.Message Then
                    mExMessComm = ex.Message
                    WriteAppLog(ex, "Comandi Web " & ex.StackTrace)
                    LogMsg(mErrore & " Comandi Web: " & mExMessComm)
                    gLog = True
                End If
            Finally
                iDate = Now
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Args layout: 0 input ID, 1 message, 2 acceptance type as Integer, 3 cUtente, 4 output type
    ''' text. The outcome is 0 on acceptance, -1 when AccettaAllarme reports the mNoLevel message,
    ''' and -2 for any other failure. A conversion error or a Nothing argument throws into the
    ''' Catch, and no outcome is written.
    ''' </summary>
    Private Sub AccettazioneAllarmeWeb(ByVal iComm As cComando)
        Try
            Dim IdIng As String = iComm.Args(0).ToString
            Dim Mess As String = iComm.Args(1).ToString
            Dim TipoAcc As Integer = CType(iComm.Args(2), Integer)
            Dim User As cUtente = CType(iComm.Args(3), cUtente)
            Dim TipoUsc As String = iComm.Args(4).ToString
            Dim isOk As Boolean
            isOk = ModuloAllarmi.AccettaAllarme(IdIng, Now, Mess, TipoAcc, User, TipoUsc)
            If isOk Then
                mGestioneComandi.AggiornaComando(iComm.ID, 0)
            Else
                Dim ex1 As String = ModuloAllarmi.ExMessage
                Select Case ex1
                    Case mNoLevel
                        mGestioneComandi.AggiornaComando(iComm.ID, -1)
                    Case Else
                        mGestioneComandi.AggiornaComando(iComm.ID, -2)
                End Select
                LogMsg(mErrore & " Acc. Web: " & ex1)
                gLog = True
            End If
            mExMessWriteAcc = ""
        Catch ex As Exception
            If mExMessWriteAcc <> ex.Message Then
                mExMessWriteAcc = ex.Message
                WriteAppLog(ex, "Accettazione Web " & ex.StackTrace)
                LogMsg(mErrore & " Accettazione Web: " & mExMessWriteAcc)
                gLog = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Args layout: 0 probe type, 1 probe ID, 2 and 3 the field and value of the off state, 4 and 5
    ''' the field and value of the on state, 6 cUtente. A probe ID missing from the input or output
    ''' list gives outcome -1 at once. Probe types other than input and output skip that check.
    ''' </summary>
    Private Sub CambiaStatoWeb(ByVal iComm As cComando)
        Try
            Dim tipoSonda As ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA = CType(iComm.Args(0), ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA)
            Dim SondaID As String = iComm.Args(1).ToString
            Select Case tipoSonda
                Case ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT
                    If Not ListaIngressi.Tipi.Contains(SondaID) Then
                        mGestioneComandi.AggiornaComando(iComm.ID, -1)
                        Exit Sub
                    End If
                Case ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                    If Not ListaUscite.Tipi.Contains(SondaID) Then
                        mGestioneComandi.AggiornaComando(iComm.ID, -1)
                        Exit Sub
                    End If
            End Select
            ' A Nothing field argument means that state is not requested, so either half of the
            ' change can be left out. When both are Nothing, nothing is inserted and the command
            ' still reports 0.
            Dim stOff As cStato = Nothing
            If Not iComm.Args(2) Is Nothing Then
                stOff = New cStato
                stOff.Campo = CType(iComm.Args(2), cStato.TIPO_CAMPO)
                stOff.Valore = CType(iComm.Args(3), Boolean)
            End If
            Dim stOn As cStato = Nothing
            If Not iComm.Args(4) Is Nothing Then
                stOn = New cStato
                stOn.Campo = CType(iComm.Args(4), cStato.TIPO_CAMPO)
                stOn.Valore = CType(iComm.Args(5), Boolean)
            End If
            Dim CurrentUser As cUtente = CType(iComm.Args(6), cUtente)
            Dim lStato As cListaStato
            lStato = New cListaStato
            lStato.ConnectionString = ConnStrConf
            Dim isOk As Boolean = True
            If Not stOff Is Nothing Then
                stOff.TipoSonda = tipoSonda
                stOff.ID = SondaID
                stOff.Utente = CurrentUser.Nome
                isOk = lStato.InsertStato(stOff, CurrentUser)
            End If
            ' The on state is written only after the off state succeeds. A failed off insert
            ' therefore stores neither state and reports -1.
            If isOk AndAlso Not stOn Is Nothing Then

                stOn.TipoSonda = tipoSonda
                stOn.ID = SondaID
                stOn.Utente = CurrentUser.Nome
                isOk = lStato.InsertStato(stOn, CurrentUser)
            End If
            If isOk Then
                mGestioneComandi.AggiornaComando(iComm.ID, 0)
            Else
                mGestioneComandi.AggiornaComando(iComm.ID, -1)
                LogMsg(mErrore & " Cambia St. Web: " & lStato.ExMessage)
                gLog = True
            End If
            mExMessCambiaStato = ""
        Catch ex As Exception
            If mExMessCambiaStato <> ex.Message Then
                mExMessCambiaStato = ex.Message
                WriteAppLog(ex, "Cambia Stato Web " & ex.StackTrace)
                LogMsg(mErrore & " Cambia Stato Web: " & mExMessCambiaStato)
                gLog = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Args layout: 0 start, 1 end, 2 intervention type, 3 probe type, 4 probe ID, 5 calibration
    ''' validity as Integer, 6 notes, 7 altered-calibration flag, 8 cUtente. ForceReloadMaut starts
    ''' False and is read back after RegistraIntervento.
    ''' </summary>
    Private Sub RegistraInterventoWeb(ByVal iComm As cComando)
        Dim ForceReloadMaut As Boolean
        Try
            Dim intervento As New cManut
            intervento.TempoInizio = CType(iComm.Args(0), Date)
            intervento.TempoFine = CType(iComm.Args(1), Date)
            intervento.TipoIntervento = CType(iComm.Args(2), cManut.TIPO_INTERVENTO)
            intervento.TipoSonda = CType(iComm.Args(3), ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA)
            intervento.ID = iComm.Args(4).ToString
            intervento.ValiditaCalibrazione = CType(iComm.Args(5), Integer)
            intervento.Note = iComm.Args(6).ToString
            intervento.CalibrazioneAlterata = CType(iComm.Args(7), Boolean)
            Dim CurrentUser As cUtente = CType(iComm.Args(8), cUtente)
            Dim listaManut As New cListaManut
            listaManut.ConnectionString = ConnStrConf
            listaManut.ListaIngressi = ListaIngressi
            listaManut.ListaUscite = ListaUscite
            Dim isOk As Boolean = True
            isOk = listaManut.RegistraIntervento(intervento, ForceReloadMaut, CurrentUser)
            ' Raising gReloadManut makes the next GestioneManutenzione pass reload MyListaScad
            ' before it checks deadlines. The flag is raised whenever ForceReloadMaut is set,
            ' whether or not the registration succeeded.
            If ForceReloadMaut Then
                gReloadManut = True
            End If
            If isOk Then
                mGestioneComandi.AggiornaComando(iComm.ID, 0)
            Else
                mGestioneComandi.AggiornaComando(iComm.ID, -1)
                LogMsg(mErrore & " Reg. Int. Web: " & listaManut.ExMessage)
                gLog = True
            End If
            mExMessRegInt = ""
        Catch ex As Exception
            If mExMessRegInt <> ex.Message Then
                mExMessRegInt = ex.Message
                WriteAppLog(ex, "Registra Intervento Web " & ex.StackTrace)
                LogMsg(mErrore & " Registra Intervento Web: " & mExMessRegInt)
                gLog = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Args layout: 0 activity type as Integer, 1 output ID. Outcome 2 is written before the action
    ''' starts, to mark the command as in progress. The final 0 or -1 for web requests is written in
    ''' GestioneComandiInEsecuzione when a TR_WEB result completes.
    ''' </summary>
    Private Sub EseguiAzioneWeb(ByVal iComm As cComando)
        Try
            Dim EA As New cEventoAzione
            EA.Azione = CType(CType(iComm.Args(0), Integer), ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA)
            EA.IDUscita = iComm.Args(1).ToString
            EA.Tipo = "WEB"
            ' Descrizione carries the command ID as text, and no other field set on EA identifies
            ' the command.
            EA.Descrizione = iComm.ID.ToString
            mGestioneComandi.AggiornaComando(iComm.ID, 2)
            ' BeginInvoke is called with no callback or state, so EndInvoke is never called here
            ' and exceptions inside EseguiAzione do not reach this Catch.
            Dim d As New AzioneDelegate(AddressOf EseguiAzione)
            d.BeginInvoke(0, EA, Nothing, Nothing)
            mExMessExecAz = ""
        Catch ex As Exception
            If mExMessExecAz <> ex.Message Then
                mExMessExecAz = ex.Message
                WriteAppLog(ex, "Esegui Azione Web " & ex.StackTrace)
                LogMsg(mErrore & " Esegui Azione Web: " & mExMessExecAz)
                gLog = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removing an entry from mListaComandi inside For Each would invalidate the enumerator. After
    ''' each removal the scan therefore exits and starts again, and it stops when a full pass finds
    ''' no completed task. Entries still running stay for a later call.
    ''' </summary>
    Private Sub GestioneComandiInEsecuzione()
        Dim continua As Boolean = True
        Do While continua
            continua = False
            For Each result As cCommandResult In mListaComandi
                If result.Tar.IsCompleted Then
                    Try
                        ' On success a web request gets outcome 0. A window request re-enables the
                        ' synoptic that sent it, if one is named, and then shows DemoUscita with
                        ' the activity name and output ID. Invoke runs both calls on the form's
                        ' thread and waits for them to finish.
                        If result.Tar.Success Then
                            Select Case result.Richiesta
                                Case cCommandResult.TIPO_RICHIESTA.TR_WEB
                                    mGestioneComandi.AggiornaComando(result.NumComando, 0)
                                Case cCommandResult.TIPO_RICHIESTA.TR_WIN
                                    If result.Sender <> "" Then
                                        Dim d3 As New DelAbilitaSinottico(AddressOf AbilitaSinottico)
                                        Me.Invoke(d3, New Object() {result.Sender, True})
                                    End If
                                    Dim d2 As New DemoUscitaDel(AddressOf DemoUscita)
                                    Dim SottoTitolo As String = StringaTipoAttività(result.Azione.Azione) & " " & result.Azione.IDUscita
                                    Me.Invoke(d2, New Object() {SottoTitolo, mComEs})
                            End Select
                        Else
                            ' A failed action is retried while the output's TempoTentativi window,
                            ' counted in seconds from the event's original time, is still open.
                            ' For example, with Tempo 10:00:00 and TempoTentativi 30, a failure
                            ' before 10:00:30 starts a new attempt and a later one becomes final.
                            Dim azione As cEventoAzione = result.Azione
                            If ListaUscite.Tipi.Contains(azione.IDUscita) Then
                                Dim usc As cUscita
                                usc = CType(ListaUscite.Tipi(azione.IDUscita), cUscita)

                                If result.Azione.Tempo.AddSeconds(usc.TempoTentativi) > Now Then
                                    ' The retry is a new cEventoAzione that copies the fields
                                    ' below, including the original Tempo. This keeps the retry
                                    ' window anchored to the first attempt instead of moving it
                                    ' forward.
                                    Dim n As New cEventoAzione
                                    n.Allarme = result.Azione.Allarme
                                    n.Azione = result.Azione.Azione
                                    n.Descrizione = result.Azione.Descrizione
                                    n.IDIng = result.Azione.IDIng
                                    n.IDUscita = result.Azione.IDUscita
                                    n.Tempo = result.Azione.Tempo
                                    n.Tipo = result.Azione.Tipo
                                    n.Valore = result.Azione.Valore
                                    Dim d As New AzioneDelegate(AddressOf EseguiAzione)
                                    d.BeginInvoke(0, n, Nothing, Nothing)
                                Else
                                    Select Case result.Richiesta
                                        Case cCommandResult.TIPO_RICHIESTA.TR_WEB
                                            mGestioneComandi.AggiornaComando(result.NumComando, -1)
                                        Case cCommandResult.TIPO_RICHIESTA.TR_WIN
                                            If result.Sender <> "" Then
                                                Dim d3 As New DelAbilitaSinottico(AddressOf AbilitaSinottico)
                                                Me.Invoke(d3, New Object() {result.Sender, True})
                                            End If
                                    End Select
                                    ' On a final failure, the message joins mComFal, the output
                                    ' ID, the activity name and the task's error text when there
                                    ' is one.
                                    Dim Mess As String = mComFal & azione.IDUscita & ", " & StringaTipoAttività(azione.Azione) & ". "
                                    If result.Tar.Error IsNot Nothing Then
                                        Mess = Mess & result.Tar.Error.Message
                                    End If
                                    LogMsg(mErrore & " " & Mess)
                                    gLog = True

                                    ' Mail and SMS notices are separate asynchronous actions on
                                    ' the same output. Only the mail notice carries the error
                                    ' text, which it holds in Tipo.
                                    If usc.MailFall Then
                                        Dim EA As New cEventoAzione
                                        EA.Descrizione = Now.ToString(mDateFormat & " HH:mm:ss") & ": " & mComFal & azione.IDUscita & ", " & StringaTipoAttività(azione.Azione) & ". "
                                        If result.Tar.Error IsNot Nothing Then
                                            EA.Tipo = result.Tar.Error.Message
                                        End If
                                        EA.Tempo = Now
                                        EA.IDUscita = azione.IDUscita
                                        EA.Azione = ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA.MAIL_USCITA
                                        Dim d As New AzioneDelegate(AddressOf EseguiAzione)
                                        d.BeginInvoke(0, EA, Nothing, Nothing)
                                    End If

                                    If usc.SmsFall Then
                                        Dim EA As New cEventoAzione
                                        EA.Descrizione = Now.ToString(mDateFormat & " HH:mm:ss") & ": " & mComFal & azione.IDUscita & ", " & StringaTipoAttività(azione.Azione) & ". "
                                        EA.Tempo = Now
                                        EA.IDUscita = azione.IDUscita
                                        EA.Azione = ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA.SMS_USCITA
                                        Dim d As New AzioneDelegate(AddressOf EseguiAzione)
                                        d.BeginInvoke(0, EA, Nothing, Nothing)
                                    End If
                                End If

                            Else
                                ' An output ID that is no longer in ListaUscite gives no retry
                                ' window, so the request is closed as failed at once, with no log
                                ' entry and no notice.
                                Select Case result.Richiesta
                                    Case cCommandResult.TIPO_RICHIESTA.TR_WEB
                                        mGestioneComandi.AggiornaComando(result.NumComando, -1)
                                    Case cCommandResult.TIPO_RICHIESTA.TR_WIN
                                        If result.Sender <> "" Then
                                            Dim d3 As New DelAbilitaSinottico(AddressOf AbilitaSinottico)
                                            Me.Invoke(d3, New Object() {result.Sender, True})
                                        End If
                                End Select
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' The entry is removed even when handling threw, because the empty Catch
                    ' discards the error. Without this, a failing entry would be handled again on
                    ' every scan.
                    mListaComandi.Remove(result)
                    continua = True
                    Exit For
                End If
            Next

        Loop
    End Sub

    ''' <summary>
    ''' MyNomeSinottico and MySinForm are parallel arrays matched by index. Only the first name
    ''' equal to Syn is used, and a Nothing form ends the call. Only the form's direct child
    ''' controls are switched, and disabling them also makes their contents unusable.
    ''' </summary>
    Private Sub AbilitaSinottico(ByVal Syn As String, ByVal Ab As Boolean)

        If MyNomeSinottico.Length > 0 Then
            For i As Integer = 0 To MyNomeSinottico.Length - 1
                If Syn = MyNomeSinottico(i) Then
                    If MySinForm(i) Is Nothing Then Exit Sub
                    Dim c As Control
                    For Each c In CType(MySinForm(i), Control).Controls
                        c.Enabled = Ab
                    Next
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' iAbStato stays False until one minute has passed since iMyDataSt, so no report goes out in
    ''' that first minute. iAbStato is updated by reference, so the caller keeps the result.
    ''' </summary>
    Private Sub GestioneInvioStato(ByRef iAbStato As Boolean, ByRef iMyDataSt As Date)
        ' gCaricaStato is a one-shot request that is cleared before loading. A failed CaricaDati
        ' is logged but not retried until the flag is set again.
        If gCaricaStato Then
            gCaricaStato = False
            If MyStato.CaricaDati Then
            Else
                LogMsg(mErrore & " CaricaStato: " & MyStato.ExMessage)
                gLog = True
            End If
        End If
        If Not iAbStato Then
            If Now > iMyDataSt.AddMinutes(1) Then
                iAbStato = True
            End If
        End If
        If iAbStato AndAlso MyStato.AbilitaInvio Then
            ' When the report period has expired, the mail and SMS sends start asynchronously and
            ' AggiornaUltimoInvio records the send straight away. The recorded time therefore
            ' reflects dispatch, not delivery, and it is updated even when neither channel is
            ' enabled.
            If MyStato.Scaduto Then
                If MyStato.Mail Then
                    Dim id As New AzioneDelegate(AddressOf EseguiAzione)
                    Dim d As New cEventoAzione
                    d.Azione = ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA.INVIO_STATO_EMAIL
                    id.BeginInvoke(0, d, Nothing, Nothing)
                End If
                If MyStato.Sms Then
                    Dim id As New AzioneDelegate(AddressOf EseguiAzione)
                    Dim d As New cEventoAzione
                    d.Azione = ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA.INVIO_STATO_SMS
                    id.BeginInvoke(0, d, Nothing, Nothing)
                End If
                If MyStato.AggiornaUltimoInvio Then
                    mExMessStato = ""
                Else
                    If mExMessStato <> MyStato.ExMessage Then
                        mExMessStato = MyStato.ExMessage
                        LogMsg(mErrore & " Stato AggiornaUltimoInvio: " & mExMessStato)
                        gLog = True
                    End If
                End If
            End If
            If MyStato.Blog Then
                If MyStato.ScadutoBlog Then
                    Dim id As New AzioneDelegate(AddressOf EseguiAzione)
                    Dim d As New cEventoAzione
                    d.Azione = ConfigurazioneCanali.cIngresso.TIPO_ATTIVITA.INVIO_STATO_BLOG
                    d.Descrizione = MyStato.IDBlog.ToString
                    ' The blog action's Tempo is the start of the period to report. With no
                    ' previous send it is Now minus BlogIntervallo minutes, so 60 covers the last
                    ' hour; otherwise it is BlogUltimoInvioOk. The last-send time is then updated
                    ' right after dispatch.
                    If MyStato.BlogUltimoInvio = Nothing Then
                        d.Tempo = Now.AddMinutes(MyStato.BlogIntervallo * -1)
                    Else
                        d.Tempo = MyStato.BlogUltimoInvioOk
                    End If
                    id.BeginInvoke(0, d, Nothing, Nothing)
                    If MyStato.AggiornaUltimoInvioBlog Then
                        mExMessBlog = ""
                    Else
                        If mExMessBlog <> MyStato.ExMessage Then
                            mExMessBlog = MyStato.ExMessage
                            LogMsg(mErrore & " Blog AggiornaUltimoInvio: " & mExMessBlog)
                            gLog = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless gManutenzione is set. A pending gReloadManut reloads the deadline list
    ''' first. GestioneManutenzione on MyListaScad must return True before any Notifica entry is
    ''' processed.
    ''' </summary>
    Private Sub GestioneManutenzione()
        Try
            If gManutenzione Then
                If gReloadManut Then
                    gReloadManut = False
                    If MyListaScad.CaricaDati Then
                    Else
                        LogMsg(mErrCarMan & MyListaScad.ExMessage)
                        gLog = True
                    End If
                End If
                If MyListaScad.GestioneManutenzione Then
                    ' Each due entry is passed to the GestisciScadenzeManutenzione overload for an
                    ' input or an output, looked up by probe ID. A probe missing from its list
                    ' gets no notice.
                    For Each s As cScadenza In MyListaScad.Notifica
                        Select Case s.TipoSonda
                            Case ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_INPUT
                                If ListaIngressi.Tipi.Contains(s.ID) Then
                                    Dim ing As cMainIngresso = CType(ListaIngressi.Tipi(s.ID), cMainIngresso)
                                    GestisciScadenzeManutenzione(s, ing)
                                End If
                            Case ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                                If ListaUscite.Tipi.Contains(s.ID) Then
                                    Dim usc As cUscita = CType(ListaUscite.Tipi(s.ID), cUscita)
                                    GestisciScadenzeManutenzione(s, usc)
                                End If
                        End Select
                        ' UltimaNotifica is set to Now and saved for every entry, including
                        ' entries whose probe was not found.
                        s.UltimaNotifica = Now
                        If MyListaScad.AggiornaNotifica(s) Then
                            mExMessScad = ""
                        Else
                            If mExMessScad <> MyListaScad.ExMessage Then
                                mExMessScad = MyListaScad.ExMessage
                                LogMsg(mErrore & " ListaScedenze AggiornaNotifica: " & mExMessScad)
                                gLog = True
                            End If
                        End If
                    Next
                Else
                    ' mExMessScad is shared by the AggiornaNotifica failures, the
                    ' GestioneManutenzione failures and the exceptions below. A different error
                    ' from one of these sources therefore resets the repeat filter for the others.
                    If mExMessScad <> MyListaScad.ExMessage Then
                        mExMessScad = MyListaScad.ExMessage
                        LogMsg(mErrore & " ListaScadenze GestioneManutenzione: " & mExMessScad)
                        gLog = True
                    End If
                End If
            End If
        Catch ex As Exception
            If mExMessScad <> ex.Message Then
                mExMessScad = ex.Message
                WriteAppLog(ex, "GestioneManutenzione " & ex.StackTrace)
                LogMsg(mErrore & " GestioneManutenzione: " & mExMessScad)
                gLog = True
            End If
        End Try
    End Sub

#End Region

End Class
