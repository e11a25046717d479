' Handles the events that MainForm's child windows raise and opens the single-instance
' configuration windows. Each child window lives in a WithEvents field. Its FormClosing handler
' sets that field to Nothing, so the next Apri procedure builds a fresh instance; while the field
' is set, the Apri procedure restores and focuses the open one instead. Configuration windows
' expose ExitSalva, Applica and Modificato. These are read before the field is cleared: Modificato
' causes a LogModifica entry, and Applica reloads whatever that window affects. UserActive events
' all call IniziaTimer, the same call MyConfUt's handler uses to restart timing when mTempoLogout
' is positive.
Imports ClassiBase
Imports ClassiGen

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' A Nothing directory is ignored and nothing changes. Otherwise the chosen folder becomes the
    ''' shared UserDir, is stored by SalvaDir and is pushed back into the form, so the next export
    ''' from any window starts there.
    ''' </summary>
    Private Sub MyAnaForm_Export(ByVal ExpDir As String) Handles MyAnaForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyAnaForm.ExportDirectory = UserDir
        End If
    End Sub
    ''' <summary>
    ''' Activity in the child window counts as user activity and restarts the timer through
    ''' IniziaTimer.
    ''' </summary>
    Private Sub MyAnaForm_UserActive() Handles MyAnaForm.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyStatisticheForm_Export(ByVal ExpDir As String) Handles MyStatisticheForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyStatisticheForm.ExportDir = UserDir
        End If
    End Sub
    Private Sub MyStatisticheForm_UserActive() Handles MyStatisticheForm.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyConfSms_UserActive() Handles MyConfSms.UserActive
        IniziaTimer()
    End Sub

    ''' <summary>
    ''' Clearing the field also detaches its WithEvents handlers, and it is what tells the Apri
    ''' procedures that a new instance must be created.
    ''' </summary>
    Private Sub MySoundForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MySoundForm.FormClosing
        MySoundForm = Nothing
    End Sub
    Private Sub MyAnaForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyAnaForm.FormClosing
        MyAnaForm = Nothing
    End Sub
    Private Sub MyAllForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyAllForm.FormClosing
        MyAllForm = Nothing
    End Sub
    Private Sub MyStatisticheForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyStatisticheForm.FormClosing
        MyStatisticheForm = Nothing
    End Sub
    ''' <summary>
    ''' Applica here is the heaviest reload in this file: every MDI child is closed and the main
    ''' setup is run again through Fine and Inizio.
    ''' </summary>
    Private Sub MyConfIng_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfIng.FormClosing
        ' Salva comes from ExitSalva and gates everything else; Modif and App are ignored unless
        ' Salva is True.
        Dim Salva, App, Modif As Boolean
        Dim myForm As System.Windows.Forms.Form

        App = False

        ' Exits if the field was already cleared, so a second FormClosing for the same window does
        ' nothing.
        If MyConfIng Is Nothing Then Exit Sub

        ' The three flags are copied before the field is cleared, because the reference is lost
        ' afterwards.
        Salva = MyConfIng.ExitSalva
        App = MyConfIng.Applica
        Modif = MyConfIng.Modificato

        ' Clearing the field first detaches this handler and makes the guard above exit, so this
        ' logic cannot run again for this window while the MDI children are being closed below.
        MyConfIng = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfIngr)
            End If
            If App Then
                ' Closing each child fires that child's own FormClosing handler, so fields such as
                ' MyAnaForm become Nothing if those forms were MDI children.
                For Each myForm In Me.MdiChildren
                    myForm.Close()
                Next

                ' Fine must run before Inizio; the pair tears down and rebuilds the main state
                ' with the new channel configuration.
                Fine()
                Inizio()

                ' Only windows that still exist after the children were closed and Inizio ran get
                ' their data reloaded; cleared fields are skipped.
                If MyAnaForm IsNot Nothing Then MyAnaForm.CaricaDati()
                If MyAllForm IsNot Nothing Then MyAllForm.CaricaDati()
                If MyStatisticheForm IsNot Nothing Then MyStatisticheForm.CaricaDati()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same save, log and apply pattern; applying only calls RicaricaVis, with no restart.
    ''' </summary>
    Private Sub MyConfVis_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfVis.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyConfVis Is Nothing Then Exit Sub

        Salva = MyConfVis.ExitSalva
        App = MyConfVis.Applica
        Modif = MyConfVis.Modificato
        MyConfVis = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfTrend)
            End If
            If App Then
                RicaricaVis()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closing the synoptics configuration logs under its own message, and applying it reloads
    ''' through RicaricaVis.
    ''' </summary>
    Private Sub MyConfSin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfSin.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyConfSin Is Nothing Then Exit Sub

        Salva = MyConfSin.ExitSalva
        App = MyConfSin.Applica
        Modif = MyConfSin.Modificato
        MyConfSin = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfSinottici)
            End If

            If App Then
                RicaricaVis()
            End If
        End If
    End Sub
    Private Sub MyConfSin_UserActive() Handles MyConfSin.UserActive
        IniziaTimer()
    End Sub
    ''' <summary>
    ''' When applied, the mail settings are reloaded into MyMail while mMailMutex is held.
    ''' </summary>
    Private Sub MyConfMail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfMail.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyConfMail Is Nothing Then Exit Sub

        Salva = MyConfMail.ExitSalva
        App = MyConfMail.Applica
        Modif = MyConfMail.Modificato
        MyConfMail = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfMail)
            End If
            If App Then
                ' The mutex guards MyMail during CaricaDati; any other code that takes mMailMutex
                ' waits until the reload finishes.
                mMailMutex.WaitOne()

                ' Cari starts False, so if CaricaDati throws, the message below still appears with
                ' the exception text in ErrMsg.
                Dim Cari As Boolean = False
                Dim ErrMsg As String = ""

                Try
                    Cari = MyMail.CaricaDati()
                    ErrMsg = MyMail.ExMessage
                Catch ex As Exception
                    ErrMsg = ex.Message
                Finally
                    ' Releasing in Finally means an exception cannot leave the mutex owned by this
                    ' thread.
                    mMailMutex.ReleaseMutex()
                End Try
                ' The message box is shown only after the mutex is released, so a dialog left open
                ' does not block others waiting on mMailMutex.
                If Not Cari Then MsgBox(mErrCarMail + ErrMsg, MsgBoxStyle.Exclamation, mMsgBoxCap)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applying user settings reloads the user list, then either rebuilds logout timing and group
    ''' state (when user management is enabled) or falls back to a default user with administrator
    ''' setup.
    ''' </summary>
    Private Sub MyConfUt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfUt.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False
        Dim Login As String = ""

        If MyConfUt Is Nothing Then Exit Sub

        Salva = MyConfUt.ExitSalva
        App = MyConfUt.Applica
        Modif = MyConfUt.Modificato

        MyConfUt = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfUt)
            End If
            If App Then
                ' CaricaUtenti runs first, so the checks below see the reloaded mAbUtenti,
                ' mAbGruppi, mCambioAb and mTempoLogout values.
                CaricaUtenti()

                ' With groups disabled, a forced group on the current user no longer applies.
                If Not mAbGruppi Then
                    mUtente.ForzaGruppo = False
                End If

                If mAbUtenti Then
                    ' When mCambioAb is set, Timer1 is armed with a 100 ms interval, so its tick
                    ' handler runs almost at once.
                    If mCambioAb Then
                        Timer1.Interval = 100
                        Timer1.Enabled = True
                    Else
                        ' A mTempoLogout of zero or less means no timed logout, so Timer1 is
                        ' stopped rather than restarted.
                        If mTempoLogout > 0 Then
                            IniziaTimer()
                        Else
                            Timer1.Enabled = False
                        End If
                    End If

                    If mAbGruppi Then
                        ' After the group list reloads, a forced group that is no longer in it is
                        ' dropped. For example, if the forced group was deleted in this window,
                        ' ForzaGruppo becomes False.
                        If mListaGruppi.CaricaDati Then
                            If mUtente.ForzaGruppo Then
                                If Not mListaGruppi.Tipi.Contains(mUtente.GruppoForzato) Then
                                    mUtente.ForzaGruppo = False
                                End If
                            End If
                        Else
                            ' A failed group load leaves the forced group untouched and only
                            ' reports mListaGruppi.ExMessage.
                            MsgBox(mErrCarGr + mListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                        End If
                    End If

                    CaricaMenuGruppi()
                Else
                    ' User management is off, so the current user is replaced by a new default
                    ' cUtente, the groups menu is hidden and Timer1 stops.
                    mUtente = New GestioneUtenti.cUtente
                    GruppiToolStripMenuItem.Visible = False
                    Timer1.Enabled = False
                    ConfAmministratore()

                    lUtenti.Text = mGestUtDis
                End If

                ' RicaricaVis runs on both branches, so the views reflect the new user and group
                ' state.
                RicaricaVis()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applying SMS settings follows the mail pattern, reloading MySms under mSmsMutex with the
    ''' message shown after release.
    ''' </summary>
    Private Sub MyConfSms_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfSms.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyConfSms Is Nothing Then Exit Sub

        Salva = MyConfSms.ExitSalva
        App = MyConfSms.Applica
        Modif = MyConfSms.Modificato
        MyConfSms = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfSms)
            End If
            If App Then
                mSmsMutex.WaitOne()

                Dim Cari As Boolean = False
                Dim ErrMsg As String = ""

                Try
                    Cari = MySms.CaricaDati()
                    ErrMsg = MySms.ExMessage
                Catch ex As Exception
                    ErrMsg = ex.Message
                Finally
                    mSmsMutex.ReleaseMutex()
                End Try
                If Not Cari Then MsgBox(mErrCarSms + ErrMsg, MsgBoxStyle.Exclamation, mMsgBoxCap)
            End If
        End If
    End Sub
    ''' <summary>
    ''' This window is judged by DialogResult OK rather than ExitSalva, and applying only sets the
    ''' gCaricaStato flag instead of reloading here.
    ''' </summary>
    Private Sub MyConfStato_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfStato.FormClosing
        If MyConfStato.DialogResult = Windows.Forms.DialogResult.OK Then
            If MyConfStato.Modificato Then
                LogModifica(mModConfStato)
            End If
            gCaricaStato = True
        End If

        MyConfStato = Nothing
    End Sub
    Private Sub MyAzForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyAzForm.FormClosing
        MyAzForm = Nothing
    End Sub
    Private Sub MyAzForm_UserActive() Handles MyAzForm.UserActive
        IniziaTimer()
    End Sub
    Private Sub MyLogForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyLogForm.FormClosing
        MyLogForm = Nothing
    End Sub
    Private Sub MyLogForm_UserActive() Handles MyLogForm.UserActive
        IniziaTimer()
    End Sub
    Private Sub MyInfoForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyInfoForm.FormClosing
        MyInfoForm = Nothing
    End Sub

    ''' <summary>
    ''' Handles FormClosed rather than FormClosing and also unchecks the menu item, so the menu
    ''' check mark follows the window's open state.
    ''' </summary>
    Private Sub MyRiepilogo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyRiepilogo.FormClosed
        RiepilogoIngressiToolStripMenuItem.Checked = False
        MyRiepilogo = Nothing
    End Sub
    ''' <summary>
    ''' Works on a freshly loaded copy of the channel configuration from ConnStrConf rather than
    ''' VariabiliGlobali.ListaIngressi. An ID not found in it opens nothing and shows no message.
    ''' </summary>
    Private Sub MyRiepilogo_ApriAllarmi(ByVal ID As String) Handles MyRiepilogo.ApriAllarmi
        Dim TmpIng As New ConfigurazioneCanali.cConfCanali
        TmpIng.ConnectionString = VariabiliGlobali.ConnStrConf
        If TmpIng.CaricaDati Then
            If TmpIng.Tipi.Contains(ID) Then
                Dim InsAl As New ConfigurazioneCanali.fAllarmiDlg
                InsAl.ConnectionString = VariabiliGlobali.ConnStrConf
                If mLang IsNot Nothing Then InsAl.UpdateLanguage(mLang)
                ' The dialog receives the channel object from the fresh copy, so it is not tied to
                ' the in-memory list.
                InsAl.Ingresso = TmpIng.Tipi(ID)
                InsAl.Show()
            End If
        Else
            MsgBox(mErrCarIngr + TmpIng.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Sub
    ''' <summary>
    ''' An ID missing from ListaIngressi is ignored silently, while an input with no image shows
    ''' mLocNonConf.
    ''' </summary>
    Private Sub MyRiepilogo_ApriImmagine(ByVal ID As String) Handles MyRiepilogo.ApriImmagine
        IniziaTimer()
        Dim Ingr As ConfigurazioneCanali.cMainIngresso
        Dim VisImm As New ConfigurazioneCanali.fImmagine
        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)

            If Ingr.Immagine <> "" Then
                ' Image names are relative to the Immagini folder under the startup path. For
                ' example, Immagine "a.jpg" gives StartupPath\Immagini\a.jpg.
                VisImm.NomeFile = Application.StartupPath + "\Immagini\" + Ingr.Immagine
                VisImm.IDIngresso = ID
                If mLang IsNot Nothing Then VisImm.UpdateLanguage(mLang)
                ' The window is shown before CaricaImmagine loads the file into it.
                VisImm.Show()
                VisImm.CaricaImmagine()
            Else
                MsgBox(mLocNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' DeterminaPagina maps the input ID to a trend page name, and an empty result means the input
    ''' is on no page.
    ''' </summary>
    Private Sub MyRiepilogo_ApriRealTime(ByVal ID As String) Handles MyRiepilogo.ApriRealTime
        IniziaTimer()

        Dim Nome As String

        Nome = DeterminaPagina(ID)

        If Nome = "" Then Exit Sub

        ' MyTSI and MyTrendForm are indexed in step, and a checked menu item means its trend
        ' window is open. AttivaPagina takes a 1-based number, so a match at i = 2 calls
        ' AttivaPagina(3, Nome).
        If MyTSI.Length > 0 Then
            Dim i As Integer
            For i = 0 To MyTSI.Length - 1
                If MyTSI(i).Text = Nome Then
                    If MyTSI(i).Checked Then
                        MyTrendForm(i).WindowState = FormWindowState.Normal
                        MyTrendForm(i).Focus()
                    Else
                        AttivaPagina(i + 1, Nome)
                        MyTSI(i).Checked = True
                    End If
                    ' Only the first menu item whose text equals the page name is used.
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Opens the historical analysis window and moves it to the page that holds the input.
    ''' </summary>
    Private Sub MyRiepilogo_ApriStorico(ByVal ID As String) Handles MyRiepilogo.ApriStorico
        Dim Nome As String

        Nome = DeterminaPagina(ID)

        IniziaTimer()
        If Nome = "" Then Exit Sub

        ' MyAnaForm is used right after this call, so ApriStoricoAna must leave that field set.
        ApriStoricoAna()
        MyAnaForm.VisualizzaPagina(Nome)
    End Sub
    ''' <summary>
    ''' Opens the procedure file configured for the input, resolved against the Immagini folder.
    ''' </summary>
    Private Sub MyRiepilogo_ApriProcedura(ByVal ID As String) Handles MyRiepilogo.ApriProcedura
        Dim Ingr As ConfigurazioneCanali.cMainIngresso

        IniziaTimer()
        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)

            If Ingr.Procedura <> "" Then
                Try
                    ' Process.Start opens the file with its associated program. Any failure, such
                    ' as a missing file, is caught and shown with mErrore.
                    System.Diagnostics.Process.Start(Application.StartupPath + "\Immagini\" + Ingr.Procedura)
                Catch ex As Exception
                    MsgBox(mErrore + ": " + ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
                End Try
            Else
                MsgBox(mProcNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as ApriProcedura but for the Varie file, with mVarNonConf shown when none is set.
    ''' </summary>
    Private Sub MyRiepilogo_ApriVarie(ByVal ID As String) Handles MyRiepilogo.ApriVarie
        Dim Ingr As ConfigurazioneCanali.cMainIngresso
        IniziaTimer()
        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)
            If Ingr.Varie <> "" Then
                Try
                    System.Diagnostics.Process.Start(Application.StartupPath + "\Immagini\" + Ingr.Varie)
                Catch ex As Exception
                    MsgBox(mErrore + ": " + ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
                End Try
            Else
                MsgBox(mVarNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
            End If
        End If
    End Sub
    ''' <summary>
    ''' WebCam 1 uses index 0 of the input's per-camera arrays; ApriWebCam2 uses index 1.
    ''' </summary>
    Private Sub MyRiepilogo_ApriWebCam1(ByVal ID As String) Handles MyRiepilogo.ApriWebCam1
        Dim Ingr As ConfigurazioneCanali.cMainIngresso
        Dim WebC As WebCam.fWebCam

        IniziaTimer()

        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)

            If Ingr.WebCamStato(0) = ConfigurazioneCanali.VariabiliGlobali.TIPO_WEBCAM.NO_WEBCAM Then
                MsgBox(mWebCam1NonConf, MsgBoxStyle.Information, mMsgBoxTitle)
                Exit Sub
            End If

            ' The window opens before the camera starts, so it stays open even if no local device
            ' matches below.
            WebC = New WebCam.fWebCam()
            WebC.Text = ID + " - WebCam 1"
            WebC.ExportDir = UserDir
            WebC.Show()

            If Ingr.WebCamStato(0) = ConfigurazioneCanali.VariabiliGlobali.TIPO_WEBCAM.WEBCAM_LOCALE Then
                ' A local camera is chosen by its position in Cam.Devices. For example, with
                ' devices "A" and "B" and a configured device "B", StartLocal(1, rate) is called.
                Dim Cam As New WebCam.cWebCam
                Cam.GetDevices()

                Dim Counter As Integer = 0
                For Each Str As String In Cam.Devices
                    If Str = Ingr.WebCamDevice(0) Then
                        WebC.StartLocal(Counter, Ingr.WebCamRate(0))
                        Exit Sub
                    Else
                        Counter = Counter + 1
                    End If
                Next
            Else
                ' Any state other than NO_WEBCAM or WEBCAM_LOCALE is treated as a network camera.
                WebC.StartNetwork(Ingr.WebCamImageUri(0), Ingr.WebCamRate(0), Ingr.WebCamAbilitaCredenziali(0), Ingr.WebCamUserName(0), Ingr.WebCamPassword(0), Ingr.WebCamDomain(0))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of ApriWebCam1 for the second camera, reading index 1 of every per-camera array.
    ''' </summary>
    Private Sub MyRiepilogo_ApriWebCam2(ByVal ID As String) Handles MyRiepilogo.ApriWebCam2
        Dim Ingr As ConfigurazioneCanali.cMainIngresso
        Dim WebC As WebCam.fWebCam

        IniziaTimer()

        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)

            If Ingr.WebCamStato(1) = ConfigurazioneCanali.VariabiliGlobali.TIPO_WEBCAM.NO_WEBCAM Then
                MsgBox(mWebCam2NonConf, MsgBoxStyle.Information, mMsgBoxTitle)
                Exit Sub
            End If

            WebC = New WebCam.fWebCam()
            WebC.Text = ID + " - WebCam 2"
            WebC.ExportDir = UserDir
            WebC.Show()

            If Ingr.WebCamStato(1) = ConfigurazioneCanali.VariabiliGlobali.TIPO_WEBCAM.WEBCAM_LOCALE Then
                Dim Cam As New WebCam.cWebCam
                Cam.GetDevices()

                Dim Counter As Integer = 0
                For Each Str As String In Cam.Devices
                    If Str = Ingr.WebCamDevice(1) Then
                        WebC.StartLocal(Counter, Ingr.WebCamRate(1))
                        Exit Sub
                    Else
                        Counter = Counter + 1
                    End If
                Next
            Else
                ' Network settings come from the same index-1 entries: image URI, rate, credential
                ' switch, user name, password and domain.
                WebC.StartNetwork(Ingr.WebCamImageUri(1), Ingr.WebCamRate(1), Ingr.WebCamAbilitaCredenziali(1), Ingr.WebCamUserName(1), Ingr.WebCamPassword(1), Ingr.WebCamDomain(1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the device that owns the input's variable by its FullAddress and shows that device's
    ''' window.
    ''' </summary>
    Private Sub MyRiepilogo_ApriDeviceWindow(ByVal ID As String) Handles MyRiepilogo.ApriDeviceWindow
        Dim Ingr As ConfigurazioneCanali.cMainIngresso

        IniziaTimer()

        If VariabiliGlobali.ListaIngressi.Tipi.Contains(ID) Then
            Ingr = VariabiliGlobali.ListaIngressi.Tipi(ID)

            ' If _nodes is missing, the address is unknown or the device has no window, the same
            ' mDeviceWindowNonConf message appears.
            If _nodes IsNot Nothing Then
                Try
                    If _nodes.Vars.Contains(Ingr.FullAddress) Then
                        Dim _var As CALRAVEL.Nodes.Vars.Var
                        Dim _dev As CALRAVEL.Nodes.Devices.Device

                        _var = _nodes.Vars(Ingr.FullAddress)
                        ' The variable's Parent is taken as the device that owns it.
                        _dev = _var.Parent

                        If _dev.DeviceWindow IsNot Nothing Then
                            _dev.DeviceWindow.Show()
                        Else
                            MsgBox(mDeviceWindowNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
                        End If
                    Else
                        MsgBox(mDeviceWindowNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
                    End If
                Catch ex As Exception
                    MsgBox(mErrore + ": " + ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
                End Try
            Else
                MsgBox(mDeviceWindowNonConf, MsgBoxStyle.Information, mMsgBoxTitle)
            End If
        End If
    End Sub

    Private Sub MyLogForm_Export(ByVal ExpDir As String) Handles MyLogForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyLogForm.ExportPath = UserDir
        End If
    End Sub

    ''' <summary>
    ''' Stops, disposes and clears the control when the trial period expires.
    ''' </summary>
    Private Sub MyAttTemp_Scaduto() Handles MyAttTemp.Scaduto
        Try
            MyAttTemp.MyStop()
            MyAttTemp.Dispose()
            MyAttTemp = Nothing
        Catch ex As Exception

        Finally
            ' SwitchMode is in Finally, so it runs even when stopping or disposing the control
            ' throws, and any such exception is swallowed.
            SwitchMode()
        End Try
    End Sub
    ''' <summary>
    ''' Raised when the user asks to activate from the trial warning, before the control runs the
    ''' activation itself (its Timer2); Timer3 then reads the recorded state back.
    ''' </summary>
    Private Sub MyAttTemp_Attiva() Handles MyAttTemp.Attiva
        mAttRichiesta = True
    End Sub
    ''' <summary>
    ''' Becomes True on an activation request, and nothing in this file sets it back to False.
    ''' </summary>
    Private mAttRichiesta As Boolean
    ''' <summary>
    ''' Applying new maintenance deadlines only sets gReloadManut instead of reloading here.
    ''' </summary>
    Private Sub MyScadenzeManutenzioneForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyScadenzeManutenzioneForm.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyScadenzeManutenzioneForm Is Nothing Then Exit Sub

        Salva = MyScadenzeManutenzioneForm.ExitSalva
        App = MyScadenzeManutenzioneForm.Applica
        Modif = MyScadenzeManutenzioneForm.Modificato
        MyScadenzeManutenzioneForm = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModScadManut)
            End If
            If App Then
                ' The same flag is set by MyInterventiManutenzioneForm_ScadenzeCambiate, so both
                ' windows request the same maintenance reload.
                gReloadManut = True
            End If
        End If
    End Sub
    Private Sub MyScadenzeManutenzioneForm_UserActive() Handles MyScadenzeManutenzioneForm.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyStatoIngressiUsciteForm_Export(ByVal ExpDir As String) Handles MyStatoIngressiUsciteForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyStatoIngressiUsciteForm.ExportDir = UserDir
        End If
    End Sub
    Private Sub MyStatoIngressiUsciteForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyStatoIngressiUsciteForm.FormClosing
        MyStatoIngressiUsciteForm = Nothing
    End Sub
    Private Sub MyStatoIngressiUsciteForm_UserActive() Handles MyStatoIngressiUsciteForm.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyInterventiManutenzioneForm_Export(ByVal ExpDir As String) Handles MyInterventiManutenzioneForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyInterventiManutenzioneForm.ExportDir = UserDir
        End If
    End Sub
    Private Sub MyInterventiManutenzioneForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyInterventiManutenzioneForm.FormClosing
        MyInterventiManutenzioneForm = Nothing
    End Sub
    Private Sub MyInterventiManutenzioneForm_UserActive() Handles MyInterventiManutenzioneForm.UserActive
        IniziaTimer()
    End Sub
    Private Sub MyInterventiManutenzioneForm_ScadenzeCambiate() Handles MyInterventiManutenzioneForm.ScadenzeCambiate
        gReloadManut = True
    End Sub

    ''' <summary>
    ''' For the web settings only the change is logged; closing this window triggers no reload.
    ''' </summary>
    Private Sub MyConfWeb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfWeb.FormClosing
        Dim Salva, App, Modif As Boolean
        App = False

        If MyConfWeb Is Nothing Then Exit Sub

        Salva = MyConfWeb.ExitSalva
        App = MyConfWeb.Applica
        Modif = MyConfWeb.Modificato
        MyConfWeb = Nothing

        If Salva Then
            If Modif Then
                LogModifica(mModConfWeb)
            End If
        End If
    End Sub
    Private Sub MyConfWeb_UserActive() Handles MyConfWeb.UserActive
        IniziaTimer()
    End Sub

    ''' <summary>
    ''' Same OK-result pattern as MyConfStato; applying sets gReloadAltreImp.
    ''' </summary>
    Private Sub MyConfOthers_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfOthers.FormClosing
        If MyConfOthers.DialogResult = Windows.Forms.DialogResult.OK Then
            If MyConfOthers.Modificato Then
                LogModifica(mModConfOthers)
            End If
            gReloadAltreImp = True
        End If

        MyConfOthers = Nothing
    End Sub


    ''' <summary>
    ''' Single-instance opener, the pattern every Apri procedure follows: create, apply the current
    ''' language when mLang is set, then show, or restore and focus the open window.
    ''' </summary>
    Private Sub ApriInfoForm()
        IniziaTimer()
        If MyInfoForm Is Nothing Then
            MyInfoForm = New MyInfo
            If mLang IsNot Nothing Then MyInfoForm.UpdateLanguage(mLang)
            MyInfoForm.Show()
        Else
            MyInfoForm.WindowState = FormWindowState.Normal
            MyInfoForm.Focus()
        End If
    End Sub
    Private Sub ApriLogForm()
        IniziaTimer()
        If MyLogForm Is Nothing Then
            ' The log form takes the configuration connection string in its constructor and starts
            ' its exports in the shared UserDir.
            MyLogForm = New fLog(VariabiliGlobali.ConnStrConf)
            MyLogForm.ExportPath = UserDir
            If mLang IsNot Nothing Then MyLogForm.UpdateLanguage(mLang)
            MyLogForm.Show()
        Else
            MyLogForm.WindowState = FormWindowState.Normal
            MyLogForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The channel configuration window gets both connection strings, the licence settings, the
    ''' maintenance switch and the current user before it is shown.
    ''' </summary>
    Private Sub ApriConfIngressi()
        IniziaTimer()
        If MyConfIng Is Nothing Then
            MyConfIng = New ConfigurazioneCanali.fConfCanali()
            MyConfIng.ConnectionString = VariabiliGlobali.ConnStr
            MyConfIng.ConnectionStringConf = VariabiliGlobali.ConnStrConf
            Licence.Value.Configure(MyConfIng)
            MyConfIng.AbilitaManutenzione = VariabiliGlobali.gManutenzione
            MyConfIng.SaveDirectory = Application.StartupPath
            MyConfIng.Utente = mUtente
            ' The driver folder depends on VariabiliGlobali.Debug. Otherwise it is the Drivers
            ' folder under the startup path plus the language folder.
            If VariabiliGlobali.Debug Then
                MyConfIng.Path = "C:\VS2005\Telecontrollo Frigoriferi\Modulo Interfaccia MDI\1.8.1\UtenteMDI\Drivers\Ita\"
            Else
                MyConfIng.Path = Application.StartupPath & "\Drivers\" & VariabiliGlobali.LangFolder
            End If
            If mLang IsNot Nothing Then MyConfIng.UpdateLanguage(mLang)
            ' Show comes before CaricaDati, so the window is visible while its data loads.
            MyConfIng.Show()
            MyConfIng.CaricaDati()
        Else
            MyConfIng.WindowState = FormWindowState.Normal
            MyConfIng.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Unlike ApriConfIngressi, the outputs window gets only ConnStrConf as its connection string
    ''' and no save directory.
    ''' </summary>
    Private Sub ApriConfUscite()
        IniziaTimer()
        If MyConfUsc Is Nothing Then
            MyConfUsc = New ConfigurazioneCanali.fConfUscite()
            MyConfUsc.ConnectionString = VariabiliGlobali.ConnStrConf
            Licence.Value.Configure(MyConfUsc)
            MyConfUsc.AbilitaManutenzione = VariabiliGlobali.gManutenzione
            MyConfUsc.Utente = mUtente
            If VariabiliGlobali.Debug Then
                MyConfUsc.Path = "C:\VS2005\Telecontrollo Frigoriferi\Modulo Interfaccia MDI\1.8.1\UtenteMDI\Drivers\Ita\"
            Else
                MyConfUsc.Path = Application.StartupPath & "\Drivers\" & VariabiliGlobali.LangFolder
            End If
            If mLang IsNot Nothing Then MyConfUsc.UpdateLanguage(mLang)
            MyConfUsc.Show()
            MyConfUsc.CaricaDati()
        Else
            MyConfUsc.WindowState = FormWindowState.Normal
            MyConfUsc.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Group support is passed through the form's Classe object rather than a property on the form.
    ''' </summary>
    Private Sub ApriConfTrend()
        IniziaTimer()
        If MyConfVis Is Nothing Then
            MyConfVis = New ConfigurazioneCanali.fConfTrend()
            MyConfVis.ConnectionString = VariabiliGlobali.ConnStrConf
            MyConfVis.Utente = mUtente
            MyConfVis.Classe.AbilitaGruppi = mAbGruppi
            If mLang IsNot Nothing Then MyConfVis.UpdateLanguage(mLang)
            MyConfVis.Show()
            MyConfVis.CaricaDati()
        Else
            MyConfVis.WindowState = FormWindowState.Normal
            MyConfVis.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The synoptics window gets group support and the startup path as its save directory before
    ''' loading.
    ''' </summary>
    Private Sub ApriConfSinottici()
        IniziaTimer()
        If MyConfSin Is Nothing Then
            MyConfSin = New Modulo_Sinottici.fConfSinottici
            MyConfSin.ConnectionString = VariabiliGlobali.ConnStrConf
            MyConfSin.Utente = mUtente
            MyConfSin.AbilitaGruppi = mAbGruppi
            MyConfSin.SaveDirectory = Application.StartupPath
            If mLang IsNot Nothing Then MyConfSin.UpdateLanguage(mLang)
            MyConfSin.Show()
            MyConfSin.CaricaDati()
        Else
            MyConfSin.WindowState = FormWindowState.Normal
            MyConfSin.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The mail window loads its own data after being shown; reloading MyMail happens only when it
    ''' closes with apply.
    ''' </summary>
    Private Sub ApriConfMail()
        IniziaTimer()
        If MyConfMail Is Nothing Then
            MyConfMail = New ModuloMail.fMailConf
            MyConfMail.ConnectionString = VariabiliGlobali.ConnStrConf
            MyConfMail.Utente = mUtente
            If mLang IsNot Nothing Then MyConfMail.UpdateLanguage(mLang)
            MyConfMail.Show()
            MyConfMail.CaricaDati()
        Else
            MyConfMail.WindowState = FormWindowState.Normal
            MyConfMail.Focus()
        End If
    End Sub

End Class
