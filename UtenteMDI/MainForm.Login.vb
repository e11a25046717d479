' Handles the session side of the main MDI window: it reads the user, group, personal-layout and
' logout-time switches through cGen, runs the fLogin dialog, and enables menus and toolbar buttons
' according to the user's level. It also saves and restores which bars and child windows are open,
' with their geometry, through a cVis held in the ConnStrConf database. The fields mUtente,
' mAbUtenti, mAbGruppi, mAbVisPers, mTempoLogout and mCambioAb are shared by these methods, and
' CaricaUtenti is what sets most of them before Login and IniziaTimer read them. Timer1 ticks when
' no activity has been seen for mTempoLogout minutes and forces a new login, while the UserActive
' events of child forms restart that countdown.
Imports ClassiBase.LanguageBase
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Builds a cVis holding one cElVis for each bar or window whose menu item is checked, then
    ''' writes it with SalvaDati. ToolBar and StatusBar entries record only that the bar is shown,
    ''' so their geometry is all zero; window entries copy size, position, WindowState and Focused.
    ''' </summary>
    Private Sub SalvaVis()
        Dim MyVis As New cVis
        Dim cEl As cElVis
        Dim i As Integer

        ' Saving counts as user activity, so the logout countdown starts again.
        IniziaTimer()

        MyVis.Utente = mUtente
        ' Personal layouts apply only when users are enabled; otherwise AbilitaVisPers is forced
        ' to False whatever mAbVisPers holds.
        If mAbUtenti Then
            MyVis.AbilitaVisPers = mAbVisPers
        Else
            MyVis.AbilitaVisPers = False
        End If

        If ToolBarToolStripMenuItem.Checked Then
            cEl = New cElVis
            With cEl
                .ID = "ToolBar"
                .Width = 0
                .Height = 0
                .Top = 0
                .Left = 0
            End With
            MyVis.Inserisci(cEl)
        End If

        If StatusBarToolStripMenuItem.Checked Then
            cEl = New cElVis
            With cEl
                .ID = "StatusBar"
                .Width = 0
                .Height = 0
                .Top = 0
                .Left = 0
            End With
            MyVis.Inserisci(cEl)
        End If

        ' The check is cleared in MyAllarmForm_FormClosed, which keeps it in step with whether
        ' MyAllarmForm is open when its geometry is read here.
        If AllarmiAttiviToolStripMenuItem.Checked Then
            cEl = New cElVis
            With cEl
                .ID = "AllarmiAttivi"
                .Width = MyAllarmForm.Size.Width
                .Height = MyAllarmForm.Size.Height
                .Top = MyAllarmForm.Location.Y
                .Left = MyAllarmForm.Location.X
                .WindowState = MyAllarmForm.WindowState
                .Focused = MyAllarmForm.Focused
            End With
            MyVis.Inserisci(cEl)
        End If

        If RiepilogoIngressiToolStripMenuItem.Checked Then
            cEl = New cElVis
            With cEl
                .ID = "RiepilogoIngressi"
                .Width = MyRiepilogo.Size.Width
                .Height = MyRiepilogo.Size.Height
                .Top = MyRiepilogo.Location.Y
                .Left = MyRiepilogo.Location.X
                .WindowState = MyRiepilogo.WindowState
                .Focused = MyRiepilogo.Focused
            End With
            MyVis.Inserisci(cEl)
        End If

        ' Trend windows are paired by index: MyTSI(i) gives the menu text and MyTrendForm(i) the
        ' geometry, so both arrays must stay aligned. A menu item with text "Forno" is stored
        ' under the ID "IAForno".
        If MyTSI.Length > 0 Then
            For i = 0 To MyTSI.Length - 1
                ' Empty slots in the array are skipped, as are unchecked items.
                If MyTSI(i) IsNot Nothing Then
                    If MyTSI(i).Checked Then
                        cEl = New cElVis
                        With cEl
                            .ID = "IA" & MyTSI(i).Text
                            .Width = MyTrendForm(i).Size.Width
                            .Height = MyTrendForm(i).Size.Height
                            .Top = MyTrendForm(i).Location.Y
                            .Left = MyTrendForm(i).Location.X
                            .WindowState = MyTrendForm(i).WindowState
                            .Focused = MyTrendForm(i).Focused
                        End With
                        MyVis.Inserisci(cEl)
                    End If
                End If
            Next i
        End If

        ' Same index pairing for the other group of windows, using MySinTSI(i) with MySinForm(i)
        ' and the prefix "FSIN", so "Linea1" becomes "FSINLinea1".
        If MySinTSI.Length > 0 Then
            For i = 0 To MySinTSI.Length - 1
                If MySinTSI(i) IsNot Nothing Then
                    If MySinTSI(i).Checked Then
                        cEl = New cElVis
                        With cEl
                            .ID = "FSIN" & MySinTSI(i).Text
                            .Width = MySinForm(i).Size.Width
                            .Height = MySinForm(i).Size.Height
                            .Top = MySinForm(i).Location.Y
                            .Left = MySinForm(i).Location.X
                            .WindowState = MySinForm(i).WindowState
                            .Focused = MySinForm(i).Focused
                        End With
                        MyVis.Inserisci(cEl)
                    End If
                End If
            Next i
        End If
        MyVis.ConnectionString = ConnStrConf
        ' A failed save shows mErrSalvaVis with the cVis error text; the status label is still set
        ' to mVisSalvata afterwards.
        If Not MyVis.SalvaDati() Then
            MsgBox(mErrSalvaVis & MyVis.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        lStato.Text = mVisSalvata
    End Sub

    ''' <summary>
    ''' Restores the layout saved by SalvaVis: it turns every bar and the alarm item off, loads the
    ''' user's cVis, and replays each stored element by showing the bar or opening the window and
    ''' applying the saved geometry. The window of the last element marked Focused is activated at
    ''' the end, then the group label is filled in.
    ''' </summary>
    Private Sub CaricaVis()
        Dim cEl As cElVis
        Dim MyVis As New cVis
        Dim i As Integer
        Dim MyForm As Form
        Dim ElFoc As cElVis
        Dim mGr As String

        ' CaricaDir runs first so Me.UserDir matches the current user before any window is opened.
        CaricaDir()

        MyVis.Utente = mUtente

        If mAbUtenti Then
            MyVis.AbilitaVisPers = mAbVisPers
        Else
            MyVis.AbilitaVisPers = False
        End If

        ' Everything starts hidden so that only elements present in the saved data are turned back
        ' on.
        ToolBarToolStripMenuItem.Checked = False
        ToolStrip.Visible = False
        StatusBarToolStripMenuItem.Checked = False
        StatusStrip.Visible = False
        AllarmiAttiviToolStripMenuItem.Checked = False

        MyVis.ConnectionString = ConnStrConf

        ' On a load error a message is shown, but the loop below still runs over whatever Tipi
        ' contains.
        If Not MyVis.CaricaDati() Then
            MsgBox(mErrCarVis & MyVis.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        For Each cEl In MyVis.Tipi.Values
            With cEl
                Select Case .ID
                    Case "ToolBar"
                        ToolBarToolStripMenuItem.Checked = True
                        ToolStrip.Visible = True
                    Case "StatusBar"
                        StatusBarToolStripMenuItem.Checked = True
                        StatusStrip.Visible = True
                    Case "AllarmiAttivi"
                        AllarmiAttiviToolStripMenuItem.Checked = True
                        ' The geometry is assigned after ApriAllarmiAttivi, so it lands on the
                        ' form that call opened.
                        ApriAllarmiAttivi()
                        MyAllarmForm.Width = .Width
                        MyAllarmForm.Height = .Height
                        MyAllarmForm.Top = .Top
                        MyAllarmForm.Left = .Left
                        MyAllarmForm.WindowState = .WindowState

                        ' MyForm and ElFoc are overwritten each time, so if several elements are
                        ' marked Focused the last one in Tipi order wins.
                        If .Focused Then
                            MyForm = MyAllarmForm
                            ElFoc = cEl
                        End If
                    Case "RiepilogoIngressi"
                        ApriRiepilogoIngressi()
                        MyRiepilogo.Width = .Width
                        MyRiepilogo.Height = .Height
                        MyRiepilogo.Top = .Top
                        MyRiepilogo.Left = .Left
                        MyRiepilogo.WindowState = .WindowState
                        RiepilogoIngressiToolStripMenuItem.Checked = True
                        If .Focused Then
                            MyForm = MyRiepilogo
                            ElFoc = cEl
                        End If
                    Case Else
                        ' The "IA" prefix is cut with Substring(2) and compared with the trimmed
                        ' menu text; the first match opens page i+1, numbered from 1. For example
                        ' ID "IAForno" matching MyTSI(3) gives AttivaPagina(4, "Forno"). An ID
                        ' that matches no item is ignored.
                        If .ID.StartsWith("IA") Then
                            If MyTSI.Length > 0 Then
                                For i = 0 To MyTSI.Length - 1
                                    If MyTSI(i).Text.Trim = .ID.Substring(2) Then
                                        AttivaPagina(i + 1, MyTSI(i).Text.Trim)
                                        MyTrendForm(i).Width = .Width
                                        MyTrendForm(i).Height = .Height
                                        MyTrendForm(i).Top = .Top
                                        MyTrendForm(i).Left = .Left
                                        MyTrendForm(i).WindowState = .WindowState
                                        MyTSI(i).Checked = True
                                        If .Focused Then
                                            MyForm = MyTrendForm(i)
                                            ElFoc = cEl
                                        End If
                                        Exit For
                                    End If
                                Next i
                            End If
                        ' The same matching for "FSIN" IDs, cutting four characters and opening
                        ' with AttivaSinottico. IDs with neither prefix fall through and are
                        ' ignored.
                        ElseIf .ID.StartsWith("FSIN") Then
                            If MySinTSI.Length > 0 Then
                                For i = 0 To MySinTSI.Length - 1
                                    If MySinTSI(i).Text.Trim = .ID.Substring(4) Then
                                        AttivaSinottico(i + 1, MySinTSI(i).Text.Trim)
                                        MySinForm(i).Width = .Width
                                        MySinForm(i).Height = .Height
                                        MySinForm(i).Top = .Top
                                        MySinForm(i).Left = .Left
                                        MySinForm(i).WindowState = .WindowState
                                        MySinTSI(i).Checked = True
                                        If .Focused Then
                                            MyForm = MySinForm(i)
                                            ElFoc = cEl
                                        End If
                                        Exit For
                                    End If
                                Next i
                            End If
                        End If
                End Select
                ' The main form is repainted after each element is applied.
                Refresh()
            End With
        Next

        ' Activation waits until every window has been opened and placed, so later openings cannot
        ' take the focus back.
        If MyForm IsNot Nothing Then
            MyForm.Activate()
        End If

        lStato.Text = mVisCaricata

        ' With groups enabled, a user forced into a group sees that group's name, looked up by
        ' GruppoFromID, and any other user sees mTutti; with groups disabled the label shows
        ' mGestGrDis.
        If mAbGruppi Then
            If mUtente.ForzaGruppo Then
                mGr = mListaGruppi.GruppoFromID(mUtente.GruppoForzato)
                lGruppi.Text = mGruppoStr & mGr
            Else
                lGruppi.Text = mGruppoStr & mTutti
            End If
        Else
            lGruppi.Text = mGestGrDis
        End If
    End Sub

    ''' <summary>
    ''' Reads the user's export folder from the property "Dir" plus the user name, or
    ''' "DirAdministrator" when the name is empty or personal layouts are off. For user "op1" with
    ''' mAbVisPers set the key is "DirOp1"-style "Dir" &amp; "op1". A negative LeggiProprieta result
    ''' means an error and shows a message.
    ''' </summary>
    Private Sub CaricaDir()
        Dim MyGen As New ClassiGen.cGen
        Dim UserDir As String
        MyGen.ConnectionString = ConnStrConf

        If mUtente.Nome = "" Or Not mAbVisPers Then
            UserDir = "DirAdministrator"
        Else
            UserDir = "Dir" & mUtente.Nome
        End If
        If MyGen.LeggiProprieta(UserDir, Me.UserDir) < 0 Then
            MsgBox(mErrDirPers & MyGen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        ' An empty value, whether unset or unread, falls back to the user's Personal (Documents)
        ' folder.
        If Me.UserDir = "" Then
            Me.UserDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same key rule as CaricaDir, so the value written here is the one read back at the
    ''' next load.
    ''' </summary>
    Private Sub SalvaDir()
        Dim MyGen As New ClassiGen.cGen
        Dim DirName As String
        MyGen.ConnectionString = ConnStrConf
        If mUtente.Nome = "" Or Not mAbVisPers Then
            DirName = "DirAdministrator"
        Else
            DirName = "Dir" & mUtente.Nome
        End If

        If Not MyGen.ScriviProprieta(DirName, Me.UserDir) Then
            MsgBox(mErrSalvaDirPers & MyGen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
    End Sub

    ''' <summary>
    ''' Reads four settings through one cGen. Each switch is on only when the stored text is exactly
    ''' "Si"; any other value, including the empty string left by a failed read, turns it off.
    ''' </summary>
    Private Sub CaricaUtenti()
        Dim gen As ClassiGen.cGen
        Dim stmp As String = ""

        gen = New ClassiGen.cGen

        gen.ConnectionString = ConnStrConf

        If gen.LeggiProprieta("AbilitaUtenti", stmp) < 0 Then
            MsgBox(mErrCarUt & gen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        ' mCambioAb becomes True only on a switch from users disabled to enabled; Login uses it to
        ' force menus and layout to be reloaded once.
        mCambioAb = False
        If stmp = "Si" Then
            If Not mAbUtenti Then
                mCambioAb = True
            End If
            mAbUtenti = True
            LogoutToolStripMenuItem.Enabled = True
            bLogout.Enabled = True
        Else
            mAbUtenti = False
            LogoutToolStripMenuItem.Enabled = False
            bLogout.Enabled = False
        End If

        ' stmp is cleared before each read so a failed read cannot reuse the previous property's
        ' value.
        stmp = ""

        If gen.LeggiProprieta("AbilitaGruppi", stmp) < 0 Then
            MsgBox(mErrCarGr & gen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        If stmp = "Si" Then
            mAbGruppi = True
        Else
            mAbGruppi = False
        End If

        stmp = ""

        If gen.LeggiProprieta("AbilitaVisPers", stmp) < 0 Then
            MsgBox(mErrCarUt & gen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        If stmp = "Si" Then
            mAbVisPers = True
        Else
            mAbVisPers = False
        End If

        stmp = ""

        If gen.LeggiProprieta("TempoLogout", stmp) < 0 Then
            MsgBox(mErrCarUt & gen.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        ' TempoLogout is in minutes; a non-numeric or missing value leaves mTempoLogout unchanged,
        ' so "10" sets 10 while "" keeps the old value.
        If IsNumeric(stmp) Then
            mTempoLogout = CInt(stmp)
        End If
    End Sub

    ''' <summary>
    ''' Restarts the logout countdown: switching Timer1 off and on again resets the elapsed time.
    ''' The interval is minutes times 60000 milliseconds, so 5 gives 300000. The product must fit in
    ''' an Integer, which limits mTempoLogout to 35791. When users are disabled or the time is zero
    ''' or less, the timer is left as it is.
    ''' </summary>
    Private Sub IniziaTimer()
        If mAbUtenti Then
            If mTempoLogout > 0 Then
                Timer1.Enabled = False
                Timer1.Interval = mTempoLogout * 60000
                Timer1.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only when users are enabled. It stops the timer, logs the previous user's logout,
    ''' disables the other windows and shows fLogin until it returns OK, then applies the new user's
    ''' rights and layout and restarts the timer.
    ''' </summary>
    Private Sub Login()
        Dim frm As GestioneUtenti.fLogin
        Dim res As DialogResult = Windows.Forms.DialogResult.Cancel

        If mAbUtenti Then

            Timer1.Enabled = False

            If mUtente IsNot Nothing Then
                LogMsg(mLogoutUt & mUtente.Nome)
            End If

            lUtenti.Text = mUtLogin

            AbilitaAltriForm(False)

            frm = New GestioneUtenti.fLogin(ConnStrConf, gManutenzione)

            If mLang IsNot Nothing Then
                frm.UpdateLanguage(mLang)
            End If

            ' Cancel simply shows the dialog again, so the loop ends only on a successful login.
            ' An exception from ShowDialog leaves the method at once and skips every step below.
            While res <> DialogResult.OK
                Try
                    frm.ShowDialog()
                Catch ex As Exception
                    Exit Sub
                End Try
                res = frm.DialogResult
            End While

            mUtente = frm.Utente

            LogMsg(mLoginUt & mUtente.Nome)

            lUtenti.Text = mUtStr & mUtente.Nome

            ConfiguraUtente()

            ' When frm.UltimoUtente is True the windows disabled above are enabled again;
            ' otherwise they are closed without saving their changes.
            If frm.UltimoUtente Then
                AbilitaAltriForm(True)
            Else
                ChiudiAltriForm()
            End If

            ' With groups or personal layouts on, a different user always gets menus and layout
            ' reloaded, while the same user gets them only on the first login or after mCambioAb.
            ' With both off, the reload happens only on the first login, and the alarm form is
            ' given the new user.
            If mAbGruppi Or mAbVisPers Then
                If frm.UltimoUtente Then

                    If mFirstLogin Or mCambioAb Then
                        CaricaMenuGruppi()
                        RicaricaVis()
                        mFirstLogin = False
                        mCambioAb = False
                    End If
                Else
                    CaricaMenuGruppi()
                    RicaricaVis()
                End If
            Else
                If mFirstLogin Then
                    CaricaMenuGruppi()
                    RicaricaVis()
                    mFirstLogin = False
                End If
                If MyAllarmForm IsNot Nothing Then
                    MyAllarmForm.Utente = mUtente
                End If
            End If

            ' The countdown starts only after login and reloading have finished.
            IniziaTimer()
        End If

    End Sub
    ''' <summary>
    ''' ExitSalva is set to False before each Close so the forms' closing code skips saving;
    ''' MyConfUsc_FormClosing, for example, then neither logs nor applies anything. MyConfDb and the
    ''' data forms are closed without that flag.
    ''' </summary>
    Private Sub ChiudiAltriForm()

        If MyConfIng IsNot Nothing Then
            MyConfIng.ExitSalva = False
            MyConfIng.Close()
        End If
        If MyConfVis IsNot Nothing Then
            MyConfVis.ExitSalva = False
            MyConfVis.Close()
        End If
        If MyConfSin IsNot Nothing Then
            MyConfSin.ExitSalva = False
            MyConfSin.Close()
        End If
        If MyConfUt IsNot Nothing Then
            MyConfUt.ExitSalva = False
            MyConfUt.Close()
        End If
        If MyConfMail IsNot Nothing Then
            MyConfMail.ExitSalva = False
            MyConfMail.Close()
        End If
        If MyConfSms IsNot Nothing Then
            MyConfSms.ExitSalva = False
            MyConfSms.Close()
        End If
        If MyConfDb IsNot Nothing Then
            MyConfDb.Close()
        End If
        If MyConfUsc IsNot Nothing Then
            MyConfUsc.ExitSalva = False
            MyConfUsc.Close()
        End If
        If MyAnaForm IsNot Nothing Then
            MyAnaForm.Close()
        End If
        If MyAllForm IsNot Nothing Then
            MyAllForm.Close()
        End If
        If MyStatisticheForm IsNot Nothing Then
            MyStatisticheForm.Close()
        End If
        If MyAzForm IsNot Nothing Then
            MyAzForm.Close()
        End If
        If MyLogForm IsNot Nothing Then
            MyLogForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Enables or disables only the auxiliary windows that currently exist; MDI children such as
    ''' trend windows are not touched.
    ''' </summary>
    Private Sub AbilitaAltriForm(ByVal Abilita As Boolean)

        If MyConfIng IsNot Nothing Then MyConfIng.Enabled = Abilita
        If MyConfVis IsNot Nothing Then MyConfVis.Enabled = Abilita
        If MyConfSin IsNot Nothing Then MyConfSin.Enabled = Abilita
        If MyConfUt IsNot Nothing Then MyConfUt.Enabled = Abilita
        If MyConfMail IsNot Nothing Then MyConfMail.Enabled = Abilita
        If MyConfSms IsNot Nothing Then MyConfSms.Enabled = Abilita
        If MyConfDb IsNot Nothing Then MyConfDb.Enabled = Abilita
        If MyConfUsc IsNot Nothing Then MyConfUsc.Enabled = Abilita
        If MyAnaForm IsNot Nothing Then MyAnaForm.Enabled = Abilita
        If MyAllForm IsNot Nothing Then MyAllForm.Enabled = Abilita
        If MyStatisticheForm IsNot Nothing Then MyStatisticheForm.Enabled = Abilita
        If MyAzForm IsNot Nothing Then MyAzForm.Enabled = Abilita
        If MyLogForm IsNot Nothing Then MyLogForm.Enabled = Abilita
    End Sub

    ''' <summary>
    ''' The four lower levels lose every configuration menu and button, the exit item and the state
    ''' items. LU_MANUTENTORE gets configuration except web server, users, database and other
    ''' settings. Maintenance items follow gManutenzione at every level, and a level not listed
    ''' leaves all controls as they were.
    ''' </summary>
    Private Sub ConfiguraUtente()

        Select Case mUtente.Livello
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_OPERATORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_CALIBRATORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE
                IngressiToolStripMenuItem.Enabled = False
                UsciteToolStripMenu.Enabled = False
                PagineTrendToolStripMenuItem.Enabled = False
                MenuSinottici.Enabled = False
                MailToolStripMenuItem.Enabled = False
                SmsToolStripMenuItem.Enabled = False
                WebServerToolStripMenuItem.Enabled = False
                UtentiToolStripMenuItem.Enabled = False
                DatabaseToolStripMenuItem.Enabled = False
                AltroToolStripMenuItem.Enabled = False

                bConfIngr.Enabled = False
                bUscite.Enabled = False
                bConfTrend.Enabled = False
                ButtonSinottici.Enabled = False
                bConfMail.Enabled = False
                bConfSms.Enabled = False
                bConfWeb.Enabled = False
                bConfUtenti.Enabled = False
                tsDatabase.Enabled = False
                bConfAltro.Enabled = False

                EsciToolStripMenuItem.Enabled = False

                bStato.Enabled = False

                StatoToolStripMenuItem.Enabled = False

                ManutenzioneToolStripMenuItem.Enabled = gManutenzione
                bScadenze.Enabled = gManutenzione
                bStatoIngressiUscite.Enabled = gManutenzione
                bInterventi.Enabled = gManutenzione
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE
                IngressiToolStripMenuItem.Enabled = True
                UsciteToolStripMenu.Enabled = True
                PagineTrendToolStripMenuItem.Enabled = True
                MenuSinottici.Enabled = True
                MailToolStripMenuItem.Enabled = True
                SmsToolStripMenuItem.Enabled = True
                WebServerToolStripMenuItem.Enabled = False
                UtentiToolStripMenuItem.Enabled = False
                DatabaseToolStripMenuItem.Enabled = False
                AltroToolStripMenuItem.Enabled = False

                bConfIngr.Enabled = True
                bUscite.Enabled = True
                bConfTrend.Enabled = True
                ButtonSinottici.Enabled = True
                bConfMail.Enabled = True
                bConfSms.Enabled = True
                bConfWeb.Enabled = False
                bConfUtenti.Enabled = False
                tsDatabase.Enabled = False
                bConfAltro.Enabled = False

                EsciToolStripMenuItem.Enabled = True
                bStato.Enabled = True

                StatoToolStripMenuItem.Enabled = True

                ManutenzioneToolStripMenuItem.Enabled = gManutenzione
                bScadenze.Enabled = gManutenzione
                bStatoIngressiUscite.Enabled = gManutenzione
                bInterventi.Enabled = gManutenzione
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                ConfAmministratore()
        End Select
    End Sub

    ''' <summary>
    ''' Enables every configuration, exit and state control; only the maintenance items still depend
    ''' on gManutenzione.
    ''' </summary>
    Private Sub ConfAmministratore()
        IngressiToolStripMenuItem.Enabled = True
        UsciteToolStripMenu.Enabled = True
        PagineTrendToolStripMenuItem.Enabled = True
        MenuSinottici.Enabled = True
        MailToolStripMenuItem.Enabled = True
        SmsToolStripMenuItem.Enabled = True
        WebServerToolStripMenuItem.Enabled = True
        UtentiToolStripMenuItem.Enabled = True
        DatabaseToolStripMenuItem.Enabled = True
        AltroToolStripMenuItem.Enabled = True

        bConfIngr.Enabled = True
        bUscite.Enabled = True
        bConfTrend.Enabled = True
        ButtonSinottici.Enabled = True
        bConfMail.Enabled = True
        bConfSms.Enabled = True
        bConfWeb.Enabled = True
        bConfUtenti.Enabled = True
        tsDatabase.Enabled = True
        bConfAltro.Enabled = True

        EsciToolStripMenuItem.Enabled = True
        bStato.Enabled = True

        StatoToolStripMenuItem.Enabled = True

        ManutenzioneToolStripMenuItem.Enabled = gManutenzione
        bScadenze.Enabled = gManutenzione
        bStatoIngressiUscite.Enabled = gManutenzione
        bInterventi.Enabled = gManutenzione
    End Sub

    ''' <summary>
    ''' Closes all MDI children and replays the saved layout with CaricaVis; the timer restart makes
    ''' the call count as activity.
    ''' </summary>
    Private Sub CaricaVisualizzazione()
        Dim cform As Form

        IniziaTimer()
        For Each cform In Me.MdiChildren
            cform.Close()
        Next

        CaricaVis()
    End Sub

    ''' <summary>
    ''' A tick means the logout time passed without activity, so the user must log in again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Login()
    End Sub

    ''' <summary>
    ''' CaricaPagine and CaricaSinottici run before CaricaVis because CaricaVis matches saved IDs
    ''' against the MyTSI and MySinTSI entries. Data forms that stay open are then reloaded with
    ''' CaricaDati.
    ''' </summary>
    Private Sub RicaricaVis()
        Dim cform As Form

        For Each cform In Me.MdiChildren
            cform.Close()
        Next

        CaricaPagine()
        CaricaSinottici()
        CaricaVis()
        If MyAnaForm IsNot Nothing Then MyAnaForm.CaricaDati()
        If MyAllForm IsNot Nothing Then MyAllForm.CaricaDati()
        If MyStatisticheForm IsNot Nothing Then MyStatisticheForm.CaricaDati()
    End Sub

    ''' <summary>
    ''' Returns the Descrizione of the first trend page whose IDIngresso slots 0 to 2 contain ID, or
    ''' an empty string when no page does.
    ''' </summary>
    Private Function DeterminaPagina(ByVal ID As String) As String
        Dim pa As ConfigurazioneCanali.cPaginaTrend
        Dim ing As Integer
        Dim p As String = ""

        For Each pa In ListaPagine.Tipi.Values
            For ing = 0 To 2
                If pa.IDIngresso(ing) = ID Then
                    p = pa.Descrizione
                    Return p
                End If
            Next
        Next

        Return p
    End Function

    ''' <summary>
    ''' Writes the message only when g_DriverVerbose is set.
    ''' </summary>
    Private Sub LogMsgCALRAVEL(ByVal Msg As String)
        If g_DriverVerbose Then
            LogMsg(Msg)
        End If
    End Sub

    ''' <summary>
    ''' Each call creates a new cLog on ConnStrConf for a single message.
    ''' </summary>
    Private Sub LogMsg(ByVal Msg As String)
        Dim mylog As New ClassiGen.cLog(ConnStrConf)

        mylog.ScriviMessaggio(Msg)
    End Sub

    ''' <summary>
    ''' Errors raised while writing the application log are discarded so logging cannot stop the
    ''' caller.
    ''' </summary>
    Public Sub WriteAppLog(ByVal e As Exception, ByVal Msg As String)
        Try
            My.Application.Log.WriteException(e, TraceEventType.Error, Msg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes the message with mUtStr, the user name and ". " when a named user is logged in;
    ''' errors from logging are discarded.
    ''' </summary>
    Private Sub LogModifica(ByVal Msg As String)
        Dim strl As String = ""

        If mUtente IsNot Nothing Then
            If mUtente.Nome <> "" Then
                strl = mUtStr & mUtente.Nome & ". "
            End If
        End If
        Try
            LogMsg(strl & Msg)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each UserActive handler below restarts the logout countdown.
    ''' </summary>
    Private Sub MyConfUt_UserActive() Handles MyConfUt.UserActive
        IniziaTimer()
    End Sub

    ''' <summary>
    ''' Clearing the check and the field makes SalvaVis skip the alarm entry and lets a later open
    ''' create a new form.
    ''' </summary>
    Private Sub MyAllarmForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyAllarmForm.FormClosed
        AllarmiAttiviToolStripMenuItem.Checked = False
        MyAllarmForm = Nothing
    End Sub

    Private Sub MyAllarmForm_UserActive() Handles MyAllarmForm.UserActive
        IniziaTimer()
    End Sub

    ''' <summary>
    ''' A non-Nothing folder becomes UserDir, is stored for the user through SalvaDir and is passed
    ''' back to MyAllForm.
    ''' </summary>
    Private Sub MyAllForm_Export(ByVal ExpDir As String) Handles MyAllForm.Export
        If ExpDir IsNot Nothing Then
            UserDir = ExpDir
            SalvaDir()
            MyAllForm.ExportDirectory = UserDir
        End If
    End Sub

    ''' <summary>
    ''' Copies the form's flags before clearing MyConfUsc. Only when ExitSalva is True does it log a
    ''' change and, if Applica is set, close all MDI children, run Fine then Inizio, and reload the
    ''' open data forms.
    ''' </summary>
    Private Sub MyConfUsc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfUsc.FormClosing
        Dim form As Form
        Dim ApplicaMod As Boolean = False
        Dim UscMod As Boolean
        Dim ExitSalva As Boolean

        ' The guard stops the handler when the field is already Nothing.
        If MyConfUsc Is Nothing Then Exit Sub

        ExitSalva = MyConfUsc.ExitSalva
        ApplicaMod = MyConfUsc.Applica
        UscMod = MyConfUsc.Modificato

        MyConfUsc = Nothing
        If ExitSalva Then
            If UscMod Then
                LogModifica(mModConfUsc)
            End If
            If ApplicaMod Then
                For Each form In Me.MdiChildren
                    form.Close()
                Next

                Fine()
                Inizio()

                If MyAnaForm IsNot Nothing Then MyAnaForm.CaricaDati()
                If MyAllForm IsNot Nothing Then MyAllForm.CaricaDati()
                If MyStatisticheForm IsNot Nothing Then MyStatisticheForm.CaricaDati()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The change is logged and Inizio runs only when mRicomincia is set; the flag is cleared
    ''' before Inizio so a later close does not restart again.
    ''' </summary>
    Private Sub MyConfDb_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyConfDb.FormClosing
        Dim res As Boolean
        res = MyConfDb.Modificato

        MyConfDb = Nothing
        If mRicomincia Then
            If res Then LogModifica(mModConfDB)
            mRicomincia = False
            Inizio()
        End If
    End Sub

    ''' <summary>
    ''' Restarts the logout countdown on activity in MyConfUsc.
    ''' </summary>
    Private Sub MyConfUsc_UserActive() Handles MyConfUsc.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyAllForm_UserActive() Handles MyAllForm.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyConfIng_UserActive() Handles MyConfIng.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyConfDb_UserActive() Handles MyConfDb.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyConfVis_UserActive() Handles MyConfVis.UserActive
        IniziaTimer()
    End Sub

    Private Sub MyConfMail_UserActive() Handles MyConfMail.UserActive
        IniziaTimer()
    End Sub

    ''' <summary>
    ''' Restarts the logout countdown on activity in MyConfStato.
    ''' </summary>
    Private Sub MyConfStato_UserActive() Handles MyConfStato.UserActive
        IniziaTimer()
    End Sub
End Class
