' Helpers for the main MDI window: they build and send maintenance-deadline notices, restart the
' session, clear remembered error texts, poll flags on a timer, and update the general-alarm
' label. Background work talks to the window in two ways. It sets shared flags (gLog, gAllAtt,
' gReloadAll) that Timer3_Tick checks and clears on the UI thread. It also calls
' AggiornaAllarmeGenerale, which re-invokes itself on the UI thread when needed. Notices are
' handed off asynchronously through AzioneDelegate to EseguiAzione.
Imports System.IO.Ports
Imports System.Threading
Imports ClassiBase
Imports System.Drawing.Drawing2D
Imports ModuloAllarmi
Imports StoricoDati
Imports ModuloStatistiche
Imports System.Data.SqlClient
Imports ConfigurazioneCanali
Imports System.Windows.Forms
Imports AttivazioneProdotti
Imports Modulo_Sinottici
Imports ManutenzioneSonde
Imports ModuloGestioneComandi
Imports ModuloMail

Imports RiepilogoIngressi

Partial Public Class MainForm
    Inherits Form
    Implements ILanguage

#Region "Variabili locali"

#Region "FormStorico"

#End Region

#Region "TipoIngresso"

#End Region

#End Region
#Region "Manutenzione Sonde"
    ''' <summary>
    ''' Builds one text from several pieces: the current timestamp, the input or output label, the
    ''' ID, the calibration or maintenance label, then mScadStr or mScadFutStr with the due time.
    ''' That same text goes out as a mail notice, an SMS notice, both or neither, according to the
    ''' sonda's flags.
    ''' </summary>
    Private Sub GestisciScadenzeManutenzione(ByRef MyScad As cScadenza, ByVal MySonda As IManutenzione)
        Dim Mess As String = Now.ToString(mDateFormat & " HH:mm:ss") & ": "
        Dim TipoTesto As String = ""
        ' A TipoSonda that is neither input nor output adds no label and leaves TipoTesto empty.
        Select Case MyScad.TipoSonda
            Case TIPO_SONDA.TS_INPUT
                Mess &= mIngressoStr & " "
                TipoTesto = "INGRESSO"
            Case TIPO_SONDA.TS_OUTPUT
                Mess &= mUscitaStr & " "
                TipoTesto = "USCITA"
        End Select
        Mess &= MyScad.ID

        Select Case MyScad.TipoScadenza
            Case cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                Mess &= ", " & mCalibrStr & " "
            Case cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD
                Mess &= ", " & mManutStr & " "
        End Select

        ' A due time equal to the current instant is not earlier than Now, so it gets the future
        ' wording.
        If (MyScad.Tempo < Now) Then
            Mess &= " " & mScadStr & " " & MyScad.Tempo.ToString(mDateFormat & " HH:mm:ss")
        Else
            Mess &= " " & mScadFutStr & " " & MyScad.Tempo.ToString(mDateFormat & " HH:mm:ss")
        End If
        If MySonda.InviaMailManutenzione Then
            Dim Az As New AzioneDelegate(AddressOf EseguiAzione)
            Dim ev As New cEventoAzione()
            ev.Azione = cIngresso.TIPO_ATTIVITA.AVVISO_MANUTENZIONE_MAIL
            ev.Descrizione = Mess
            ev.Tipo = TipoTesto
            Select Case MyScad.TipoSonda
                Case TIPO_SONDA.TS_INPUT
                    ' Only one of IDIng or IDUscita is set, matching the sonda type.
                    ev.IDIng = MyScad.ID
                Case TIPO_SONDA.TS_OUTPUT
                    ev.IDUscita = MyScad.ID
            End Select

            ' BeginInvoke runs EseguiAzione on a pool thread with ID 0 and no callback, so this
            ' method returns without waiting for the notice to be sent.
            Az.BeginInvoke(0, ev, Nothing, Nothing)
        End If
        If MySonda.InviaSmsManutenzione Then
            Dim Az As New AzioneDelegate(AddressOf EseguiAzione)
            Dim ev As New cEventoAzione()
            ev.Azione = cIngresso.TIPO_ATTIVITA.AVVISO_MANUTENZIONE_SMS
            ev.Descrizione = Mess
            ev.Tipo = TipoTesto
            Select Case MyScad.TipoSonda
                Case TIPO_SONDA.TS_INPUT
                    ev.IDIng = MyScad.ID
                Case TIPO_SONDA.TS_OUTPUT
                    ev.IDUscita = MyScad.ID
            End Select

            Az.BeginInvoke(0, ev, Nothing, Nothing)
        End If
    End Sub
#End Region
#Region "Riavvio"
    ''' <summary>
    ''' Closes every MDI child first, then runs Fine, Inizializzazioni and Inizio in that order to
    ''' tear down and rebuild the session. After that it reloads data in the analysis, alarm and
    ''' statistics forms held in fields, if they are set.
    ''' </summary>
    Private Sub SwitchMode()
        For Each MyForm As Form In MdiChildren
            MyForm.Close()
        Next
        Fine()
        Inizializzazioni()
        Inizio()
        If MyAnaForm IsNot Nothing Then
            MyAnaForm.CaricaDati()
        End If
        If MyAllForm IsNot Nothing Then
            MyAllForm.CaricaDati()
        End If
        If MyStatisticheForm IsNot Nothing Then
            MyStatisticheForm.CaricaDati()
        End If
    End Sub
#End Region
#Region "MessError"
    ''' <summary>
    ''' The error handlers log a message only when it differs from the stored text. Clearing every
    ''' stored text lets the next occurrence of each error be logged again.
    ''' </summary>
    Private Sub ResetErrMess()
        mExMessGenIngr = ""
        mExMessAggIngr = ""
        mExMessAll = ""
        mExMessSalva = ""
        mExMessStato = ""
        mExMessBlog = ""
        mExMessComm = ""
        mExMessReadComm = ""
        mExMessWriteAcc = ""
        mExMessAllGen = ""
        mExMessAggAllGen = ""
        mExMessScad = ""
        mExMessCambiaStato = ""
        mExMessRegInt = ""
        mExMessExecAz = ""
        mExMessMainThread = ""
        mExMessActionThread = ""
        mExMessMainFunction = ""
        mExMessActionFunction = ""
    End Sub
#End Region
#Region "Segnali da Timer"
    ''' <summary>
    ''' Runs on the UI thread and acts on flags that background code raises, clearing each flag so
    ''' its action runs once.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ''Qui verifico se sono stati sollevati dei segnali dagli invii per visualizzazioni che devono avvenire dopo
        ''Log
        If gLog Then
            ApriLogForm()
            gLog = False
        End If
        ''Gestione Allarmi Telefonata
        If gAllAtt Then
            ' The flag is cleared before the window opens, so a failure in ApriAlAttTimer is not
            ' retried on every tick.
            gAllAtt = False
            Try
                ApriAlAttTimer()
                If Me.WindowState = FormWindowState.Minimized Then
                    Me.WindowState = FormWindowState.Maximized
                End If
                ' TopMost is set only long enough to bring the restored window in front; Finally
                ' always turns it off again, even if opening fails.
                Me.TopMost = True
            Catch ex As Exception
            Finally
                Me.TopMost = False
            End Try
        End If

        ' Activation is checked only while a request is pending. Once it reports SA_ACT, the
        ' pending state ends and the temporary activation object is stopped and disposed.
        If mAttRichiesta AndAlso (New cAttivazione With {.SoftwareKey = mAttTitle, .InstallTime = gInstallTime}).ControllaAttivazione = cAttivazione.STATO_ATTIVAZIONE.SA_ACT Then
            mAttRichiesta = False
            Registrato = True
            If MyAttTemp IsNot Nothing Then
                MyAttTemp.MyStop()
                MyAttTemp.Dispose()
                MyAttTemp = Nothing
            End If
        End If
        ' Lets a background thread ask for a full restart, which then runs safely on the UI thread
        ' through SwitchMode.
        If gReloadAll Then
            gReloadAll = False
            LogMsg("Auto Restart")
            SwitchMode()
        End If

    End Sub
#End Region

#Region "Aggiorna Puntamento ad Oggetto Allarmi"


    Public Delegate Sub AzioneDelegate(ByVal ID As Integer, ByVal Az As cEventoAzione)
#End Region

#Region "Metodi di utilità"
#Region "Allarme Generale"

    Public Delegate Sub AggAllGenDel(ByVal iAll As Boolean)

    ''' <summary>
    ''' When called from another thread, Invoke re-enters this method on the UI thread and blocks
    ''' until it finishes. An unchanged state returns early, so the label is repainted only on a
    ''' real change.
    ''' </summary>
    Private Sub AggiornaAllarmeGenerale(ByVal iAll As Boolean)
        Try
            If InvokeRequired Then
                Dim d As New AggAllGenDel(AddressOf AggiornaAllarmeGenerale)
                Invoke(d, New Object() {iAll})
            Else
                If iAll = gAllarmeGenerale Then
                    Return
                End If

                gAllarmeGenerale = iAll
                Try
                    If gAllarmeGenerale Then
                        slAllarme.BackColor = Color.Red
                        slAllarme.Text = mAllGen & "ON"
                    Else
                        slAllarme.BackColor = Color.LimeGreen
                        slAllarme.Text = mAllGen & "OFF"
                    End If
                Catch ex As Exception
                    ' Logging happens only when MyStato.ExMessage differs from the last stored
                    ' text. Setting gLog makes the next Timer3 tick open the log form.
                    If mExMessAggAllGen <> MyStato.ExMessage Then
                        mExMessAggAllGen = MyStato.ExMessage
                        WriteAppLog(ex, "AggiornaLabelAllarmeGenerale" & ex.StackTrace)
                        LogMsg(mErrore & " Label All. Gen.: " & mExMessAggAllGen)
                        gLog = True
                    End If
                End Try
            End If
        Catch ex As Exception
            If mExMessAllGen <> MyStato.ExMessage Then
                mExMessAllGen = MyStato.ExMessage
                WriteAppLog(ex, "AggiornaAllarmeGenerale" & ex.StackTrace)
                LogMsg(mErrore & " All. Gen.: " & mExMessAllGen)
                gLog = True
            End If
        End Try
    End Sub

#End Region

#End Region

#Region "Delegati"
    Public Delegate Sub AggiornaIngressiDelegate()
    Public Delegate Sub ApriAlAttTimerDelegate()
    Public Delegate Sub AttivaSonoroDel()
    Public Delegate Sub DelAbilitaSinottico(ByVal Syn As String, ByVal Ab As Boolean)
    Public Delegate Sub DemoUscitaDel(ByVal l As String, ByVal iTitle As String)
#End Region

#Region "LogCom"
    Public Delegate Sub ApriLogFormDelegate()

#End Region

End Class
