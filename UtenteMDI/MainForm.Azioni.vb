' Runs the main window's queued alarm actions and hosts its menu handlers. Each action arrives as
' a cEventoAzione. SMS alerts go through InviaSmsManut, which deletes the stored action on success
' or reschedules it through RiprogrammaAzione. Output commands go through EseguiComando, which
' fakes the result in demo mode and otherwise writes to a driver variable and queues a
' cCommandResult in mListaComandi. Totalizer resets and a status upload to the blog web service
' are handled by their own routines. The input and output lists, two mutexes and the log are
' shared by all of these, and the text helpers fill %-placeholder templates from input values.
Imports System.Threading
Imports ClassiBase
Imports ConfigurazioneCanali
Imports ModuloAllarmi
Imports SalvataggioDati
Imports CALRAVEL

Partial Public Class MainForm
    Inherits Form
    Implements ILanguage

#Region "Attributi"

#End Region

#Region "Proprieta"

#End Region

#Region "Stringhe"

#End Region

#Region "Titoli Finestre"

#End Region

#Region "Stringhe Allarmi"

#End Region

#Region "Generico"

#End Region

    ''' <summary>
    ''' WithEvents lets handlers be attached to the silence-siren window. AttivaSonoro also treats a
    ''' non-Nothing value as a sign that the siren is already playing.
    ''' </summary>
    Private WithEvents MySoundForm As fTacitaSonoro

#Region "Invio Email"

    ''' <summary>
    ''' Sends an alarm SMS to the groups of the input or output named by the action. ID is the
    ''' stored action's key; 0 means the action has not been stored yet, and this decides how
    ''' RiprogrammaAzione records a retry.
    ''' </summary>
    Private Sub InviaSmsManut(ByVal ID As Integer, ByVal Az As ModuloAllarmi.cEventoAzione)
        ' mSmsMutex makes SMS sends run one at a time across threads. The retry is also scheduled
        ' while the mutex is held.
        mSmsMutex.WaitOne()
        Try
            Select Case Az.Tipo
                Case "INGRESSO"
                    ' An unknown input or output ID sends nothing and schedules no retry. Any
                    ' exception is logged and retried like a failed send, and the mutex is still
                    ' released.
                    If ListaIngressi.Tipi.Contains(Az.IDIng) Then
                        Dim MyIng As cMainIngresso = ListaIngressi.Tipi(Az.IDIng)
                        If MySms.InviaSmsAllarme(mAbGruppi, MyIng.Gruppi, Az.Descrizione) Then
                            ' The action is deleted only when it has a stored row. An action with
                            ' ID 0 that succeeds leaves nothing behind.
                            If ID > 0 Then
                                ModuloAllarmi.CancellaAzione(ID)
                            End If
                        Else
                            LogMsg(mInvioSmsFal & MySms.ExMessage)
                            RiprogrammaAzione(ID, Az)
                        End If
                    End If
                    Exit Select
                ' Output actions follow the same path as input actions, using the output's groups
                ' instead. An action Tipo other than INGRESSO or USCITA sends nothing and is not
                ' retried.
                Case "USCITA"
                    If ListaUscite.Tipi.Contains(Az.IDUscita) Then
                        Dim MyOut As cUscita = ListaUscite.Tipi(Az.IDUscita)
                        If MySms.InviaSmsAllarme(mAbGruppi, MyOut.Gruppi, Az.Descrizione) Then
                            If ID > 0 Then
                                ModuloAllarmi.CancellaAzione(ID)
                            End If
                        Else
                            LogMsg(mInvioSmsFal & MySms.ExMessage)
                            RiprogrammaAzione(ID, Az)
                        End If
                    End If
                    Exit Select
            End Select
        Catch ex As Exception
            LogMsg(mInvioSmsFal & ex.Message)
            RiprogrammaAzione(ID, Az)
        Finally
            mSmsMutex.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Schedules a retry 10 minutes from now. A failure at time T is retried at T plus 10 minutes.
    ''' A new action (ID 0) is inserted with that time, while a stored one only has its time
    ''' updated, so repeated failures do not create duplicates.
    ''' </summary>
    Private Sub RiprogrammaAzione(ByVal ID As Integer, ByVal Az As cEventoAzione)
        If ID = 0 Then
            ModuloAllarmi.InsertAzione(Az, Now.AddMinutes(10))
        Else
            ModuloAllarmi.AggiornaAzione(ID, Now.AddMinutes(10))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs one action on a field output, holding _MutexCALRAVELAction so only one output command
    ''' is built and written at a time. An unknown output, or one the driver does not know,
    ''' throws and is logged; a disabled output is skipped with no log entry.
    ''' </summary>
    Private Sub EseguiComando(ByVal Az As ModuloAllarmi.cEventoAzione)
        Try
            ' The mutex is taken inside Try so that the Finally block always releases it. This
            ' includes the early throws for unknown outputs.
            _MutexCALRAVELAction.WaitOne()
            If Not ListaUscite.Tipi.Contains(Az.IDUscita) Then
                Throw New Exception("L'uscita impostata non è valida!")
            End If
            Dim MyUsc As cUscita = ListaUscite.Tipi(Az.IDUscita)
            If MyUsc.Abilitato Then
                ' Demo mode writes nothing to the driver. After a one-second pause, it imitates
                ' the outcome each request kind would see.
                If DemoApp Then
                    If Az.Tipo = "WEB" Then
                        Thread.Sleep(1000)
                        Dim MyCom As ModuloGestioneComandi.cComandi = New ModuloGestioneComandi.cComandi()
                        MyCom.ConnectionString = ConnStrConf
                        ' For WEB requests, Az.Descrizione holds the command number, which is
                        ' parsed as Long. That command is then updated with 0 in the configuration
                        ' database. A non-numeric description throws and is logged below.
                        MyCom.AggiornaComando(CLng(Az.Descrizione), 0)
                    ElseIf Az.Tipo = "WIN" Then
                        Thread.Sleep(1000)

                        ' For WIN requests, Az.Descrizione names a synoptic to enable, if one is
                        ' given. Invoke runs AbilitaSinottico and DemoUscita on the form's UI
                        ' thread, because WinForms controls must not be touched from another
                        ' thread.
                        If Not Az.Descrizione = "" Then
                            Dim MyDeleg As New DelAbilitaSinottico(AddressOf AbilitaSinottico)
                            Me.Invoke(MyDeleg, Az.Descrizione, True)
                        End If

                        Dim Del As New DemoUscitaDel(AddressOf DemoUscita)

                        Dim Mylabel As String = Now.ToString(mDateFormat & " HH:mm:ss") & ": " & StringaTipoAttività(Az.Azione) & " " & Az.IDUscita
                        Me.Invoke(Del, Mylabel, mTitleUscita)
                    End If
                Else
                    ' Outside demo mode, the output's FullAddress must match a variable known to
                    ' the driver's node list.
                    If Not _nodes.Vars.Contains(MyUsc.FullAddress) Then
                        Throw New Exception("L'uscita impostata non è riconosciuta dal driver!")
                    End If
                    Dim HaEseguitoComando As Boolean = True
                    Dim MyVar As Nodes.Vars.Var = _nodes.Vars(MyUsc.FullAddress)
                    Dim Comando As New ArrayList()
                    Dim ScriviStato As Boolean
                    ' The command written is always three items: the new state, a second flag that
                    ' is always False, and a timestamp byte of 0.
                    Dim tScriviStato As Boolean = False
                    Dim TimeStamp As Byte = 0
                    ' ACCENDI writes a False state and SPEGNI writes True. PULSE and any other
                    ' action clear HaEseguitoComando, so nothing is written, queued or logged for
                    ' them.
                    Select Case Az.Azione
                        Case cIngresso.TIPO_ATTIVITA.ACCENDI
                            ScriviStato = False
                            Exit Select
                        Case cIngresso.TIPO_ATTIVITA.SPEGNI
                            ScriviStato = True
                            Exit Select
                        Case cIngresso.TIPO_ATTIVITA.PULSE
                            HaEseguitoComando = False
                        Case Else
                            HaEseguitoComando = False
                    End Select
                    If HaEseguitoComando Then
                        Comando.Add(ScriviStato)
                        Comando.Add(tScriviStato)
                        Comando.Add(TimeStamp)
                        ' An action with no time (default DateTime) is stamped with the current
                        ' time. This means the queued result always carries a real time.
                        If Az.Tempo = New DateTime Then
                            Az.Tempo = Now
                        End If
                        ' Write returns an async handle rather than a final outcome. It is kept in
                        ' the cCommandResult so the write can be followed up after this method
                        ' returns.
                        Dim MyTar As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult = MyVar.Write(Comando)

                        Dim MycR As New cCommandResult()
                        MycR.Azione = Az
                        MycR.Tar = MyTar
                        ' The request kind decides which identifier travels with the result. WEB
                        ' stores the command number parsed from Az.Descrizione, WIN stores the
                        ' sender name from Az.Descrizione, and anything else is marked as a
                        ' synchronization request.
                        If Az.Tipo = "WEB" Then
                            MycR.Richiesta = cCommandResult.TIPO_RICHIESTA.TR_WEB
                            MycR.NumComando = CLng(Az.Descrizione)
                        ElseIf Az.Tipo = "WIN" Then
                            MycR.Richiesta = cCommandResult.TIPO_RICHIESTA.TR_WIN
                            MycR.Sender = Az.Descrizione
                        Else
                            MycR.Richiesta = cCommandResult.TIPO_RICHIESTA.TR_SINCRO
                        End If

                        ' Each written command is appended to mListaComandi together with its
                        ' action and async handle. The log line records the handle's Success value
                        ' at the moment it is written.
                        mListaComandi.Add(MycR)
                        LogMsgCALRAVEL(Now.ToString(mDateFormat & " HH:mm:ss") & ": " & StringaTipoAttività(Az.Azione) & " " & Az.IDUscita & " Esito: " & MyTar.Success.ToString())
                    End If
                End If
            End If
        Catch ex As Exception
            LogMsgCALRAVEL("EseguiAzione:" & ex.Message)
        Finally
            _MutexCALRAVELAction.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Sets an enabled totalizer input's value to zero and writes that zero to both the data store
    ''' and the alarm module with the current time. The totalizer is looked up among the inputs
    ''' using the action's IDUscita field. A disabled input is left unchanged, and an unknown ID
    ''' throws and is logged.
    ''' </summary>
    Private Sub ResetTotalizzatore(ByVal Az As ModuloAllarmi.cEventoAzione)
        Try
            If Not ListaIngressi.Tipi.Contains(Az.IDUscita) Then
                Throw New Exception("Il totalizzatore impostato non è valido!")
            End If
            Dim MyTot As cMainIngresso = ListaIngressi.Tipi(Az.IDUscita)
            If MyTot.Abilitato Then
                MyTot.AnalogValue = 0
                MySalva.AggiornaAnalogico(MyTot.ID, MyTot.AnalogValue, 0, Now)
                ModuloAllarmi.AggiornaValoreIngresso(MyTot.ID, MyTot.AnalogValue, 0, "", Now)
            End If
        Catch ex As Exception
            LogMsg("ResetTotalizzatore:" + ex.Message())
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Uploads a status snapshot to the blog service. Az.Tempo is the cutoff that decides which
    ''' alarms are new and which are updates. The integer in Az.Descrizione is passed to every
    ''' service call. A failed upload step logs an error, sets gLog and lets the later steps still
    ''' run. Only an exception skips the rest.
    ''' </summary>
    Private Sub InviaBlogStato(ByVal Az As ModuloAllarmi.cEventoAzione)
        Try
            Dim InvioOk As Boolean = True
            Dim serviziBlog As ServizioBlog.Service = New ServizioBlog.Service

            Dim myCanali As cConfCanali = New cConfCanali()
            Dim MiEsisteConf As Boolean = False
            myCanali.ConnectionString = VariabiliGlobali.ConnStrConf
            ' If the channel configuration fails to load, MiEsisteConf stays False. Every record
            ' is then sent with both limits disabled, and every alarm with start and end values of
            ' 0.
            If myCanali.CaricaDati() Then
                MiEsisteConf = True
            End If
            Dim MyInOld As cIngresso = New cIngresso()
            Dim myRecList As List(Of ServizioBlog.cRecord) = New List(Of ServizioBlog.cRecord)
            ' Only inputs that are both enabled and valid are published. Digital inputs send
            ' DigitalValue and all other input types send AnalogValue.
            For Each MyIng As cMainIngresso In ListaIngressi.Tipi.Values
                If MyIng.Abilitato AndAlso MyIng.Valido Then
                    Dim MyRec As ServizioBlog.cRecord = New ServizioBlog.cRecord()
                    MyRec.FullAddress = MyIng.ID
                    MyRec.UM = MyIng.UM
                    If MyIng.Descrizione = "" Or MyIng.Descrizione = Nothing Then
                        MyRec.Descr = MyIng.ID
                    Else
                        MyRec.Descr = MyIng.Descrizione
                    End If

                    If MyIng.TipoIngresso <> cIngresso.TIPO_INGRESSO.DIGITALE Then
                        MyRec.Value = MyIng.AnalogValue
                    Else
                        MyRec.Value = MyIng.DigitalValue
                    End If
                    ' A data-logger input is dated by its last download. If it has never been
                    ' downloaded (default DateTime), the current time is used, as for live inputs.
                    If MyIng.DataLogger Then
                        If MyIng.UltimoScarico = New DateTime Then
                            MyRec.ValueDate = Now
                        Else
                            MyRec.ValueDate = MyIng.UltimoScarico
                        End If
                    Else
                        MyRec.ValueDate = Now
                    End If

                    Dim Carica As Boolean = False
                    If MiEsisteConf AndAlso myCanali.Tipi.Contains(MyIng.ID) Then
                        MyInOld = myCanali.Tipi(MyIng.ID)
                        Carica = True
                    End If

                    ' Limits are reset to disabled and zero for every record. They are filled in
                    ' only if the input has a configuration entry.
                    MyRec.MaxValueEnabled = False
                    MyRec.MaxValue = 0
                    MyRec.MaxValueDelay = 0
                    MyRec.MaxValueDescr = ""
                    MyRec.MinValueEnabled = False
                    MyRec.MinValue = 0
                    MyRec.MinValueDelay = 0
                    MyRec.MinValueDescr = ""

                    If Carica Then
                        ' All four alarm slots are scanned. If several slots are Hi_Pre or
                        ' Lo_Pre, the last one wins. Other alarm types give no published limit.
                        For I As Integer = 0 To 3
                            Select Case MyInOld.Allarme(I)
                                Case cIngresso.TIPO_ALLARME.Hi_Pre
                                    MyRec.MaxValueEnabled = True
                                    MyRec.MaxValue = MyInOld.SetPoint(I)
                                    MyRec.MaxValueDelay = MyInOld.Ritardo(I)
                                    MyRec.MaxValueDescr = "High Alarm"
                                    Exit Select
                                Case cIngresso.TIPO_ALLARME.Lo_Pre
                                    MyRec.MinValueEnabled = True
                                    MyRec.MinValue = MyInOld.SetPoint(I)
                                    MyRec.MinValueDelay = MyInOld.Ritardo(I)
                                    MyRec.MinValueDescr = "Low Alarm"
                                    Exit Select
                            End Select
                        Next
                    End If
                    MyRec.PublishToWeb = True
                    myRecList.Add(MyRec)
                End If
            Next

            ' The record upload's result is checked only for the literal "OK". Any other reply is
            ' logged, but the alarm uploads still go ahead.
            Dim Res As String = serviziBlog.InserisciRecord("BLOG_SERVICE_KEY", CInt(Az.Descrizione), myRecList.ToArray())
            If Res <> "OK" Then
                LogMsg(mErrore & " InviaRecBlog: " & Res)
                gLog = True
            End If

            Dim MyAllSAtt As cListaAllarmiAttivi = New cListaAllarmiAttivi()
            MyAllSAtt.ConnectionString = VariabiliGlobali.ConnStrConf
            Dim AllToIns As List(Of ServizioBlog.cAllarme) = New List(Of ServizioBlog.cAllarme)
            Dim AllToUpd As List(Of ServizioBlog.cAllarme) = New List(Of ServizioBlog.cAllarme)

            ' Active alarms that started at or after Az.Tempo are sent as inserts. Those that
            ' started earlier and have since ended at or after Az.Tempo are sent as updates.
            ' Earlier alarms that are still open (no end time) are not sent. For example, with a
            ' cutoff of 10:00, an alarm from 10:05 is inserted, one from 9:50 ending 10:02 is
            ' updated, and one from 9:50 still open is skipped.
            If MyAllSAtt.CaricaDati() Then
                For Each MyCoAll As cAllarme In MyAllSAtt.Tipi.Values
                    If MyCoAll.TempoInizio >= Az.Tempo Then
                        AllToIns.Add(ComponiAllarme(MyCoAll, MiEsisteConf, myCanali))
                    ElseIf MyCoAll.TempoFine <> New DateTime AndAlso MyCoAll.TempoFine >= Az.Tempo Then
                        AllToUpd.Add(ComponiAllarme(MyCoAll, MiEsisteConf, myCanali))
                    End If
                Next
            Else
                LogMsg(mErrore & " CaricaAllarmiAttBlog: " & MyAllSAtt.ExMessage)
                gLog = True
            End If

            Dim MyAllS As cListaStorico = New cListaStorico()
            MyAllS.ConnectionString = VariabiliGlobali.ConnStrConf
            ' History rows whose end is at or after Az.Tempo are loaded, joined to the user table
            ' and ordered by start time. The Replace turns any dot time separators from the
            ' culture into colons. Each row is then split by start time in the same way as active
            ' alarms, except that every earlier row becomes an update.
            If MyAllS.CaricaDati("SELECT SA_DataOra,SA_IDIngresso,SA_TipoAll,SA_DataOraAcc,SA_DataOraFine,SA_Codice,SA_Descr,US_Nome FROM StoricoAllarmi inner join Utenti on SA_Utente=US_ID where SA_DataOraFine >= '" & Az.Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":") & "' order by SA_DataOra") Then
                For Each MyCoAll As cAllarme In MyAllS.Tipi.Values
                    If MyCoAll.TempoInizio >= Az.Tempo Then
                        AllToIns.Add(ComponiAllarme(MyCoAll, MiEsisteConf, myCanali))
                    Else
                        AllToUpd.Add(ComponiAllarme(MyCoAll, MiEsisteConf, myCanali))
                    End If
                Next
            Else
                LogMsg(mErrore & " CaricaAllarmiBlog: " & MyAllS.ExMessage)
                gLog = True
            End If


            ' The send time is taken before the calls. It is recorded as the last successful send
            ' even when the service replies with something other than "OK". Only an exception
            ' prevents it from being recorded.
            Dim OraInvio As DateTime = Now
            Res = serviziBlog.InserisciAllarme("BLOG_SERVICE_KEY", CInt(Az.Descrizione), AllToIns.ToArray())
            If Res <> "OK" Then
                LogMsg(mErrore & " InsertAlBlog: " & Res)
                gLog = True
            End If
            Res = serviziBlog.UpdateAllarme("BLOG_SERVICE_KEY", CInt(Az.Descrizione), AllToUpd.ToArray())
            If Res <> "OK" Then
                LogMsg(mErrore & " UpdateAlBlog: " & Res)
                gLog = True
            End If

            MyStato.AggiornaUltimoInvioOkBlog(OraInvio)
        Catch ex As Exception
            LogMsg(mErrore & " InviaAlBlog: " & ex.Message)
            gLog = True
        End Try
    End Sub

    ''' <summary>
    ''' Builds one blog alarm from a stored alarm. The description is the input ID plus a suffix for
    ''' the alarm type; types not listed get the bare ID. Start and end values are both set to the
    ''' set point of the first of the four configured slots whose alarm type matches. Without a
    ''' configuration or a matching slot, both values stay 0.
    ''' </summary>
    Private Function ComponiAllarme(ByVal iCoAll As cAllarme, ByVal iCarica As Boolean, ByVal iMyCanali As cConfCanali) As ServizioBlog.cAllarme
        Dim myAl As ServizioBlog.cAllarme = New ServizioBlog.cAllarme()
        Try
            Dim myIn As cIngresso = New cIngresso()
            myAl.FullAddress = iCoAll.Ingresso

            myAl.AlDescr = iCoAll.Ingresso

            Select Case iCoAll.TipoAllarme
                Case cIngresso.TIPO_ALLARME.Errore_Com
                    myAl.AlDescr = myAl.AlDescr + " Communication Alarm"
                    Exit Select
                Case cIngresso.TIPO_ALLARME.Hi_Pre
                    myAl.AlDescr = myAl.AlDescr + " High Pre-Alarm"
                    Exit Select
                Case cIngresso.TIPO_ALLARME.HI
                    myAl.AlDescr = myAl.AlDescr + " High Alarm"
                    Exit Select
                Case cIngresso.TIPO_ALLARME.Lo_Pre
                    myAl.AlDescr = myAl.AlDescr + " Low Pre-Alarm"
                    Exit Select
                Case cIngresso.TIPO_ALLARME.LO
                    myAl.AlDescr = myAl.AlDescr + " Low Alarm"
                    Exit Select
            End Select
            myAl.AlStartDate = iCoAll.TempoInizio
            myAl.AlStartValue = 0
            myAl.AlEndValue = 0

            If iCarica AndAlso iMyCanali.Tipi.Contains(iCoAll.Ingresso) Then
                myIn = iMyCanali.Tipi(iCoAll.Ingresso)
                For I As Integer = 0 To 3
                    If myIn.Allarme(I) = iCoAll.TipoAllarme Then
                        myAl.AlStartValue = myIn.SetPoint(I)
                        myAl.AlEndValue = myIn.SetPoint(I)
                        Exit For
                    End If
                Next
            End If

            ' The end date is set only for alarms that have ended. An open alarm keeps whatever
            ' default the service class gives it.
            If iCoAll.TempoFine <> New DateTime Then
                myAl.AlEndDate = iCoAll.TempoFine
            End If
        Catch ex As Exception
        End Try
        ' Any exception is swallowed. The object is created before Try, so a partly filled alarm
        ' is still returned and is never Nothing.
        Return myAl
    End Function

    ''' <summary>
    ''' Appends one status line and its group list per input to arrays passed by reference. Both
    ''' arrays must already exist, because their Length is read. The header's %o becomes the current
    ''' time.
    ''' </summary>
    Private Sub ComponiTestoStato(ByRef intest As String, ByVal tRT As String, ByVal tDL As String, ByRef mytext() As String, ByRef mygroup() As SortedList)
        intest = intest.Replace("%o", Now.ToString(mDateFormat & " HH:mm:ss"))
        Dim destr As String = ""
        For Each Ing As cMainIngresso In ListaIngressi.Tipi.Values
            ' Each ReDim sets the upper bound to the old length, which grows the array by one
            ' slot. For example, arrays of length 2 and three inputs end at length 5, with the new
            ' lines at indexes 2, 3 and 4.
            ReDim Preserve mytext(mytext.Length)
            ReDim Preserve mygroup(mygroup.Length)
            ' Data-logger inputs use the tDL template, where %o is the last download time, blank
            ' if there has been none, or "Disab." if disabled. Live inputs use tRT.
            If Ing.DataLogger Then
                destr = tDL
                If Ing.Abilitato Then
                    If Ing.UltimoScarico = New DateTime Then
                        destr = destr.Replace("%o", "")
                    Else
                        destr = destr.Replace("%o", Ing.UltimoScarico.ToString())
                    End If
                Else
                    destr = destr.Replace("%o", "Disab.")
                End If
            Else
                destr = tRT
            End If
            destr = destr.Replace("%d", Ing.Descrizione)
            destr = destr.Replace("%i", Ing.ID)
            ' %v becomes the value, or its label if a label list exists. It becomes "Err" if
            ' ComResult is non-zero, a space if the input is not valid, and "Disab." if the input
            ' is disabled.
            If Ing.Abilitato Then
                If Ing.Valido Then
                    If Ing.ComResult = 0 Then
                        If Ing.TipoIngresso <> cIngresso.TIPO_INGRESSO.DIGITALE Then
                            If Ing.ListaEtichette.Tipi.Count > 0 Then
                                destr = destr.Replace("%v", Ing.ListaEtichette.Etichetta(Ing.AnalogValue))
                            Else
                                destr = destr.Replace("%v", Ing.AnalogValue.ToString())
                            End If
                        Else
                            If Ing.ListaEtichette.Tipi.Count > 0 Then
                                destr = destr.Replace("%v", Ing.ListaEtichette.Etichetta(Ing.DigitalValue))
                            Else
                                destr = destr.Replace("%v", Ing.DigitalValue.ToString())
                            End If
                        End If
                    Else
                        destr = destr.Replace("%v", "Err")
                    End If

                    ' %a is filled only for enabled, valid inputs. In every other case it stays in
                    ' the text unchanged.
                    If ModuloAllarmi.IsAllarm(Ing.ID) Then
                        destr = destr.Replace("%a", "ON")
                    Else
                        destr = destr.Replace("%a", "OFF")
                    End If
                Else
                    destr = destr.Replace("%v", " ")
                End If
            Else
                destr = destr.Replace("%v", "Disab.")
            End If
            destr = destr.Replace("%u", Ing.UM)
            ' The line and the input's groups go into the last slot, so both arrays stay aligned
            ' index by index.
            mytext(mytext.Length - 1) = destr
            mygroup(mygroup.Length - 1) = Ing.Gruppi
        Next
    End Sub

#Region "Testi Email"

    ''' <summary>
    ''' Fills an alarm message template in place from the action and its input. %o is the action's
    ''' own time, not the current time.
    ''' </summary>
    Private Sub ComponiTestoAllarme(ByRef MtSText As String, ByVal Az As ModuloAllarmi.cEventoAzione, ByVal MyIng As cMainIngresso)
        MtSText = MtSText.Replace("%o", Az.Tempo.ToString(mDateFormat & " HH:mm:ss"))
        MtSText = MtSText.Replace("%t", RinominaTipo(Az.Tipo))
        MtSText = MtSText.Replace("%d", MyIng.Descrizione)
        MtSText = MtSText.Replace("%a", StringaTipoAllarme(Az.Allarme))
        MtSText = MtSText.Replace("%i", Az.IDIng)
        ' For a communication-error alarm, %u takes the action's description and %v takes the raw
        ' value. Labels are used only for other alarm types, and only when the input has a label
        ' list.
        If Az.Allarme = cIngresso.TIPO_ALLARME.Errore_Com Then
            MtSText = MtSText.Replace("%u", Az.Descrizione)
            MtSText = MtSText.Replace("%v", Az.Valore.ToString())
        Else
            MtSText = MtSText.Replace("%u", MyIng.UM)
            If MyIng.ListaEtichette.Tipi.Count > 0 Then
                MtSText = MtSText.Replace("%v", MyIng.ListaEtichette.Etichetta(Az.Valore))
            Else
                MtSText = MtSText.Replace("%v", Az.Valore.ToString())
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Maps the internal event-type names to their display strings. An unknown type is returned
    ''' unchanged.
    ''' </summary>
    Private Function RinominaTipo(ByVal Tipo As String) As String
        Dim ret As String = Tipo
        Select Case Tipo
            Case "Inizio"
                ret = mTiInizio
            Case "Fine"
                ret = mTiFine
            Case "Acc"
                ret = mTiAcc
            Case "Acc & Fine"
                ret = mTiAccFine
            Case "Fine Relé"
                ret = mTiFineRel
            Case "Rip"
                ret = mTiRip
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Opens a non-modal information window. EseguiComando reaches it through Invoke so that it is
    ''' created on the UI thread.
    ''' </summary>
    Private Sub DemoUscita(ByVal l As String, ByVal iTitle As String)
        Dim Form As New fInfoUscita()
        Form.Label1.Text = l
        Form.Text = iTitle
        Form.Show()
    End Sub

#Region "Esecuzione Menu"

    ''' <summary>
    ''' Plays the siren resource in a background loop and opens the silence window. This happens
    ''' only when no silence window exists, so repeated alarms neither restart the sound nor open
    ''' another window.
    ''' </summary>
    Private Sub AttivaSonoro()
        If MySoundForm Is Nothing Then
            My.Computer.Audio.Play(My.Resources.Sirena, AudioPlayMode.BackgroundLoop)
            MySoundForm = New fTacitaSonoro()
            MySoundForm.Text = mTitleSonoro
            MySoundForm.bTacita.Text = mTacita
            MySoundForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each menu handler below only delegates to a routine that opens the matching form or runs the
    ''' matching command.
    ''' </summary>
    Private Sub IngressiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IngressiToolStripMenuItem.Click
        ApriConfIngressi()
    End Sub

    Private Sub UsciteToolStripMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsciteToolStripMenu.Click
        ApriConfUscite()
    End Sub

    Private Sub MenuSinottici_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSinottici.Click
        ApriConfSinottici()
    End Sub

#Region "Database Info"

    ''' <summary>
    ''' Application.Exit closes every form and ends the message loop.
    ''' </summary>
    Private Sub EsciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EsciToolStripMenuItem.Click
        Application.Exit()
    End Sub

    Private Sub AzioniNonEseguiteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AzioniNonEseguiteToolStripMenuItem.Click
        ApriAzForm()
    End Sub

    Private Sub SmsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmsToolStripMenuItem.Click
        ApriConfSms()
    End Sub

    Private Sub CaricaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CaricaToolStripMenuItem.Click
        CaricaVisualizzazione()
    End Sub

#Region "Menu Vario"

    ''' <summary>
    ''' Logging out shows the login again, and only when the mAbUtenti flag is set. Otherwise the
    ''' menu item does nothing.
    ''' </summary>
    Private Sub LogoutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogoutToolStripMenuItem.Click
        If mAbUtenti Then
            Login()
        End If
    End Sub

    Private Sub UtentiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UtentiToolStripMenuItem.Click
        ApriConfUtenti()
    End Sub

#End Region

    Private Sub SalvaVisualizzazioneToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvaVisualizzazioneToolStripMenuItem.Click
        SalvaVis()
    End Sub

    Private Sub PagineTrendToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PagineTrendToolStripMenuItem.Click
        ApriConfTrend()
    End Sub

    Private Sub MailToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailToolStripMenuItem.Click
        ApriConfMail()
    End Sub

    Private Sub IngressiAnalogiciToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IngressiAnalogiciToolStripMenuItem.Click
        ApriStoricoAna()
    End Sub

    Private Sub StatisticheToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatisticheToolStripButton.Click
        ApriStatistiche()
    End Sub

    Private Sub DatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseToolStripMenuItem.Click
        ApriConfDatabase()
    End Sub

#End Region

#End Region

End Class
