' Runs the startup setup of the main MDI window. It reads command-line switches and loads a
' language file named in the registry. It then applies that culture, points the connection strings
' at the registry's SQL source and reads the stored install time. Finally it checks product
' activation and parses the license string to choose registered, trial or demo mode and to set
' whether maintenance features are on. Inizializzazioni calls ControllaProva after patching
' ConnStrConf, and ControllaProva sets gInstallTime, which the activation objects then receive.
' UpdateLanguage copies translated texts into fields and controls, keeping each current text when
' a key is missing. Attiva lets the user activate later and stops the temporary-activation control
' on success.
Imports ModuloAllarmi
Imports ConfigurazioneCanali
Imports ConfigurazioneCanali.VariabiliGlobali
Imports GestioneUtenti.VariabiliGlobali
Imports ManutenzioneSonde.VariabiliGlobali
Imports StrutturaDati.VariabiliGlobali
Imports System.Data.SqlClient
Imports ManutenzioneSonde
Imports ClassiBase.VariabiliGlobali
Imports ClassiBase
Imports System.IO
Imports ModuloGestioneComandi
Imports GestioneUtenti
Imports System.Data.OleDb
Imports StrutturaDati
Imports SalvataggioDati
Imports InvioStato
Imports System.Runtime.InteropServices
Imports AttivazioneProdotti

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements ILanguage

    ''' <summary>
    ''' The order of steps matters. Switches set Debug and DemoApp, which steer every later branch.
    ''' The language loads before the culture is applied, so later messages can use translated text.
    ''' The connection strings are patched before ControllaProva reads the install time, and
    ''' gInstallTime is set before the activation check uses it.
    ''' </summary>
    Private Sub Inizializzazioni()

        ' Switches are matched case-insensitively and unknown arguments are ignored; several
        ' switches may be combined.
        For Each s As String In My.Application.CommandLineArgs
            Select Case s.ToLower()
                Case "/demo"
                    ' "/demo" sets both flags, so the activation check further down is skipped
                    ' entirely and the window opens in demo mode unless Debug later clears
                    ' DemoApp.
                    DemoApp = True
                    ForzaDemoApp = True
                Case "/debug"
                    Debug = True
                Case "/driververbose"
                    g_DriverVerbose = True
            End Select
        Next
        '
        ' Carica Lingua
        '
        Try
            ' Registry.GetValue returns the "" default when the value is missing but returns
            ' Nothing when the key itself is absent; ToString then throws and the Catch resets
            ' mLangFile to "".
            mLangFile = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "Language", "").ToString()
        Catch ex As Exception
            mLangFile = ""
            ' Outside debug the user is warned; with no language file the form keeps its designer
            ' texts and the current mCulture.
            If Debug = False Then MsgBox("Language settings not found", MsgBoxStyle.Exclamation, "Warning")
        End Try
        If mLangFile <> "" Then
            Try
                ' The folder is the file name without extension plus a backslash, e.g. "Eng.xml"
                ' gives "Eng\"; a name with invalid path characters throws and falls back to
                ' "Ita\".
                LangFolder = IO.Path.GetFileNameWithoutExtension(mLangFile) & "\"
            Catch ex As Exception
                LangFolder = "Ita\"
            End Try
            mLang = New cLanguage
            Dim langPath As String
            ' In debug the file is read from a fixed development folder, otherwise from the Lang
            ' folder beside the executable.
            If Debug Then
                langPath = "C:\VS2005\Telecontrollo Frigoriferi\Modulo Interfaccia MDI\1.8.1\UtenteMDI\Lang\" & mLangFile
            Else
                langPath = System.Windows.Forms.Application.StartupPath & "\Lang\" & mLangFile
            End If
            ' Only on a successful read are the texts applied and mCulture replaced; on failure
            ' mCulture keeps its previous value and the loader's exception text is shown.
            If mLang.ReadLangFromXml(langPath) Then
                UpdateLanguage(mLang)
                mCulture = mLang.Culture
            Else
                MsgBox("Error loading language: " & mLang.ExMessage, MsgBoxStyle.Critical, "Warning")
            End If
        End If
        ' Both formatting and UI culture are set from mCulture; an unknown culture name throws,
        ' and the caught message uses mErrChCul, already translated if the file loaded.
        Try
            My.Application.ChangeCulture(mCulture)
            My.Application.ChangeUICulture(mCulture)
        Catch ex As System.Exception
            MsgBox(mErrChCul & ex.Message, MsgBoxStyle.Critical, mMsgBoxCap)
        End Try
        ' Dates get a two-digit year, e.g. a short pattern "dd/MM/yyyy" becomes "dd/MM/yy";
        ' patterns without "yyyy" are left unchanged.
        mDateFormat = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
        ' Carica sorgente dati dal registro
        If Debug = False Then
            Try
                ' Same registry key as the language setting; a missing key makes ToString throw
                ' and DataSource becomes "".
                DataSource = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "Data Source", "").ToString
            Catch ex As Exception
                DataSource = ""
            End Try
            If DataSource <> "" Then
                ' Replace is case-sensitive, so only a lowercase "sqlexpress" in each string is
                ' swapped for the registry value; in debug both strings are left untouched.
                ConnStr = ConnStr.Replace("sqlexpress", DataSource)
                ConnStrConf = ConnStrConf.Replace("sqlexpress", DataSource)
            Else
                ' With no data source only a message is shown and startup continues with the
                ' strings as they are.
                MsgBox(mNoIstSql, MsgBoxStyle.Critical, mMsgBoxCap)
            End If
        End If
        '
        ControllaProva()
        '
        If DemoApp = False Then
            ' The activation check and license parsing run only when "/demo" was not given.
            Dim ass As New AttivazioneProdotti.cAttivazione
            ass.SoftwareKey = mAttTitle
            ' Both flags are reset first, so any activation state other than SA_ACT or
            ' SA_TRIAL_ACT leaves the program neither registered nor in trial.
            Registrato = False
            Trial = False
            ass.InstallTime = gInstallTime
            Select Case ass.ControllaAttivazione
                Case cAttivazione.STATO_ATTIVAZIONE.SA_ACT
                    Registrato = True
                Case cAttivazione.STATO_ATTIVAZIONE.SA_TRIAL_ACT
                    ' A trial gets a temporary-activation control, translated if a language is
                    ' loaded and started with the same key and install time; Attiva stops and
                    ' disposes it once activation succeeds.
                    MyAttTemp = New AttivazioneProdotti.ucAttivazioneTemporanea
                    If Not mLang Is Nothing Then MyAttTemp.UpdateLanguage(mLang)
                    MyAttTemp.SoftwareKey = mAttTitle
                    MyAttTemp.InstallTime = gInstallTime
                    MyAttTemp.Start()
                    Trial = True
            End Select
            ' Maintenance starts off and is turned on by the "MAN" option, by trial or demo mode,
            ' or by Debug.
            gManutenzione = False
            Dim parser() As String = {";"}
            ' The license is split on ";" with empty fields dropped. Field 0 holds product and
            ' options joined by "+", field 1 the maximum inputs and field 2 the driver. Example:
            ' "A+MAN+X;32;D" gives Current "A", Options {"MAN","X"}, MaxIngr 32, Driver "D" and
            ' maintenance on. Because empty fields are dropped, "A;;D" shifts "D" into field 1.
            Dim obi() As String = ass.Licenza.Split(parser, StringSplitOptions.RemoveEmptyEntries)
            If obi.Length > 1 Then
                Try
                    ' A non-numeric field makes CInt throw; the exception is swallowed and MaxIngr
                    ' keeps its previous value.
                    Licence.Value.MaxIngr = CInt(obi(1))
                Catch ex As Exception
                End Try
            End If
            If obi.Length > 2 Then
                Try
                    Licence.Value.Driver = obi(2)
                Catch ex As Exception
                End Try
            End If
            Dim pacc As String = ""
            ' An empty license leaves pacc empty, so Current keeps its old value and Options ends
            ' up empty.
            If obi.Length > 0 Then pacc = obi(0)
            parser = {"+"}
            Dim objr() As String = pacc.Split(parser, StringSplitOptions.RemoveEmptyEntries)
            If objr.Length > 0 Then Licence.Value.Current = objr(0)
            ' Options is cleared before refilling so repeated runs do not accumulate entries.
            Licence.Value.Options.Clear()
            If objr.Length > 1 Then
                For i As Integer = 1 To objr.Length - 1
                    Licence.Value.Options.Add(objr(i))
                    ' Only "MAN" has an effect here; other option codes are just stored in
                    ' Options.
                    Select Case objr(i)
                        Case "MAN"
                            gManutenzione = True
                    End Select
                Next
            End If
            ' License validity overrides activation: an invalid license clears both flags even
            ' after SA_ACT, so the next block switches to demo mode.
            If Not Licence.Value.IsValid Then
                Registrato = False
                Trial = False
                MsgBox(mLicInval, MsgBoxStyle.Critical, mMsgBoxCap)
            End If
            ' An unregistered program becomes demo unless it is in trial, and a trial still gets
            ' maintenance; Timer2 is started for both cases except in debug.
            If Not Registrato Then
                If Trial Then
                    gManutenzione = True
                Else
                    DemoApp = True
                End If
                If Debug = False Then Timer2.Enabled = True
            End If
        End If
        '
        If Debug Then
            ' Debug overrides everything before it: demo is switched off and maintenance on, even
            ' after a failed activation, though ForzaDemoApp keeps any value set by "/demo".
            DemoApp = False
            gManutenzione = True
        Else
            If DemoApp Then
                ' Demo mode always runs with maintenance enabled.
                gManutenzione = True
            End If
        End If
        '
        ' Log e titolo
        If DemoApp Then
            ' Title and startup log entry reflect the final DemoApp value after all overrides.
            Text = mTitleDemo
            LogMsg(mAvvioDemo)
        Else
            Text = mTitle
            LogMsg(mAvvio)
        End If

    End Sub
    '''<summary>Avvia il modulo che permette di attivare l'applicazione immettendo il codice</summary>
    Public Sub Attiva()
        Try
            Dim ass As New AttivazioneProdotti.cAttivazione
            ass.SoftwareKey = mAttTitle
            ass.InstallTime = gInstallTime
            If Not mLang Is Nothing Then
                ' Translated only when a language file was loaded at startup; otherwise the
                ' activation object keeps its own texts.
                ass.UpdateLanguage(mLang)
            End If
            ' On success only Registrato is set; Trial, DemoApp and gManutenzione are not
            ' recomputed here.
            If ass.AttivaProdotto = True Then
                Registrato = True
                ' The temporary control is stopped, disposed and cleared so a later successful
                ' activation does not act on it again.
                If Not MyAttTemp Is Nothing Then
                    MyAttTemp.MyStop()
                    MyAttTemp.Dispose()
                    MyAttTemp = Nothing
                End If
                MsgBox(mAttEff, MsgBoxStyle.Information, mMsgBoxTitle)
            Else
                ' An error text from the activation object is shown first; without one, the
                ' not-activated notice appears only when neither trial nor registered, so a trial
                ' user who cancels sees nothing.
                If ass.ExMessage <> "" Then
                    MsgBox(mErrAtt & ass.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                Else
                    If Trial = False And Registrato = False Then
                        MsgBox(mNoAtt, MsgBoxStyle.Information, mMsgBoxTitle)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions do not propagate: the message is stored in mExMessGenIngr, written to the
            ' application log with its stack trace, added to the event log, and gLog is set.
            mExMessGenIngr = ex.Message
            WriteAppLog(ex, "Attiva " & ex.StackTrace)
            LogMsg(mErrore & " Attiva: " & ex.Message)
            gLog = True
        End Try
    End Sub
    ''' <summary>
    ''' Imposta gInstallTime leggendo la data di installazione salvata
    ''' </summary>
    ''' <returns></returns>
    Private Function ControllaProva() As Boolean
        ' Reads the "Install" property through ConnStrConf, so it depends on the data source
        ' already being patched into that string.
        Dim gen As New ClassiGen.cGen
        gen.ConnectionString = ConnStrConf
        ' Every exit path returns False; callers rely only on gInstallTime, which is left
        ' unchanged whenever reading, decryption or parsing fails.
        ControllaProva = False
        Dim instTime As String = ""
        ' A negative result from LeggiProprieta means the property was not read and nothing
        ' changes.
        If gen.LeggiProprieta("Install", instTime) >= 0 Then
            Dim c As New cCrypto("elfo")
            Try
                ' Decryption failure or an empty result exits without touching gInstallTime.
                instTime = c.DecryptData(instTime)
                If instTime = "" Then Exit Function
            Catch ex As Exception
                Exit Function
            End Try
            If IsNumeric(instTime) Then
                ' The decrypted text is taken as a 64-bit value from DateTime.ToBinary; FromBinary
                ' restores the date including its Kind.
                Dim instDate As DateTime = Date.FromBinary(CLng(instTime))
                gInstallTime = instDate
            End If
        End If
    End Function
    ''' <summary>Applica la lingua caricata</summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Get language strings
        If Lang.SetSection("MainForm") = True Then
            ' Each CercaVoce call passes the current value as default, so keys missing from the
            ' file leave the existing text in place. gErrGen and gErrIngr are global and shared
            ' with other modules.
            gErrGen = Lang.CercaVoce("ErrGen", gErrGen)
            gErrIngr = Lang.CercaVoce("ErrIngr", gErrIngr)
            mLocNonConf = Lang.CercaVoce("LocNonConf", mLocNonConf)
            mProcNonConf = Lang.CercaVoce("ProcNonConf", mProcNonConf)
            mVarNonConf = Lang.CercaVoce("VarNonConf", mVarNonConf)
            mWebCam1NonConf = Lang.CercaVoce("WebCam1NonConf", mWebCam1NonConf)
            mWebCam2NonConf = Lang.CercaVoce("WebCam2NonConf", mWebCam2NonConf)
            mDeviceWindowNonConf = Lang.CercaVoce("DeviceWindowNonConf", mDeviceWindowNonConf)
            mErrCreaVar = Lang.CercaVoce("ErrCreaVar", mErrCreaVar)
            mIndNull = Lang.CercaVoce("IndNull", mIndNull)
            mErrAggSt = Lang.CercaVoce("ErrAggSt", mErrAggSt)
            mErrCarModIngr = Lang.CercaVoce("ErrCarModIngr", mErrCarModIngr)
            mErrCarUsc = Lang.CercaVoce("ErrCarUsc", mErrCarUsc)
            mErrCarIngr = Lang.CercaVoce("ErrCarIngr", mErrCarIngr)
            mErrCarDisp = Lang.CercaVoce("ErrCarDisp", mErrCarDisp)
            mErrCarMail = Lang.CercaVoce("ErrCarMail", mErrCarMail)
            mErrCarSms = Lang.CercaVoce("ErrCarSms", mErrCarSms)
            mErrCarStato = Lang.CercaVoce("ErrCarStato", mErrCarStato)
            mErrCarAll = Lang.CercaVoce("ErrCarAll", mErrCarAll)
            mErrCarMan = Lang.CercaVoce("ErrCarMan", mErrCarMan)
            mErrCarAllAtt = Lang.CercaVoce("ErrCarAllAtt", mErrCarAllAtt)
            mErrCarRitAll = Lang.CercaVoce("ErrCarRitAll", mErrCarRitAll)
            mErrCarRipAll = Lang.CercaVoce("ErrCarRipAll", mErrCarRipAll)
            mErrCarSalva = Lang.CercaVoce("ErrCarSalva", mErrCarSalva)
            mErrCarGr = Lang.CercaVoce("ErrCarGr", mErrCarGr)
            mGestUtDis = Lang.CercaVoce("GestUtDis", mGestUtDis)
            mErrCarPag = Lang.CercaVoce("ErrCarPag", mErrCarPag)
            mErrCarSin = Lang.CercaVoce("ErrCarSin", mErrCarSin)
            mErrCarSer = Lang.CercaVoce("ErrCarSer", mErrCarSer)
            mRiepilogo = Lang.CercaVoce("Riepilogo", mRiepilogo)
            mUscProg = Lang.CercaVoce("UscProg", mUscProg)
            mChiusProg = Lang.CercaVoce("ChiusProg", mChiusProg)
            mNoIstSql = Lang.CercaVoce("NoIstSql", mNoIstSql)
            mTitleDemo = Lang.CercaVoce("TitleDemo", mTitleDemo)
            mTitle = Lang.CercaVoce("Title", mTitle)
            mAvvioDemo = Lang.CercaVoce("AvvioDemo", mAvvioDemo)
            mAvvio = Lang.CercaVoce("Avvio", mAvvio)
            mErrAtt = Lang.CercaVoce("ErrAtt", mErrAtt)
            mNoAtt = Lang.CercaVoce("NoAtt", mNoAtt)
            mAttEff = Lang.CercaVoce("AttEff", mAttEff)
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mErrSalvaVis = Lang.CercaVoce("ErrSalvaVis", mErrSalvaVis)
            mVisSalvata = Lang.CercaVoce("VisSalvata", mVisSalvata)
            mErrCarVis = Lang.CercaVoce("ErrCarVis", mErrCarVis)
            mVisCaricata = Lang.CercaVoce("VisCaricata", mVisCaricata)
            mGruppoStr = Lang.CercaVoce("GruppoStr", mGruppoStr)
            mGestGrDis = Lang.CercaVoce("GestGrDis", mGestGrDis)
            mErrDirPers = Lang.CercaVoce("ErrDirPers", mErrDirPers)
            mErrSalvaDirPers = Lang.CercaVoce("ErrSalvaDirPers", mErrSalvaDirPers)
            mInvioMailFal = Lang.CercaVoce("InvioMailFal", mInvioMailFal)
            mInvioSmsFal = Lang.CercaVoce("InvioSmsFal", mInvioSmsFal)
            mErrCarUt = Lang.CercaVoce("ErrCarUt", mErrCarUt)
            mLogoutUt = Lang.CercaVoce("LogoutUt", mLogoutUt)
            mUtLogin = Lang.CercaVoce("UtLogin", mUtLogin)
            mLoginUt = Lang.CercaVoce("LoginUt", mLoginUt)
            mUtStr = Lang.CercaVoce("UtStr", mUtStr)
            mTitleUscita = Lang.CercaVoce("TitleUscita", mTitleUscita)
            mTitleSonoro = Lang.CercaVoce("TitleSonoro", mTitleSonoro)
            mTacita = Lang.CercaVoce("Tacita", mTacita)
            mTiInizio = Lang.CercaVoce("TiInizio", mTiInizio)
            mTiFine = Lang.CercaVoce("TiFine", mTiFine)
            mTiAcc = Lang.CercaVoce("TiAcc", mTiAcc)
            mTiAccFine = Lang.CercaVoce("TiAccFine", mTiAccFine)
            mTiFineRel = Lang.CercaVoce("TiFineRel", mTiFineRel)
            mTiRip = Lang.CercaVoce("TiRip", mTiRip)
            mErrChCul = Lang.CercaVoce("ErrChCul", mErrChCul)
            mStrGiorni = Lang.CercaVoce("StrGiorni", mStrGiorni)
            mRimangono = Lang.CercaVoce("Rimangono", mRimangono)
            mLicInval = Lang.CercaVoce("LicInval", mLicInval)
            mOpData = Lang.CercaVoce("OpData", mOpData)
            mAcqCor = Lang.CercaVoce("AcqCor", mAcqCor)
            mSalvCor = Lang.CercaVoce("SalvCor", mSalvCor)
            mAzCor = Lang.CercaVoce("AzCor", mAzCor)
            mAllGen = Lang.CercaVoce("AllGen", mAllGen)
            mComFal = Lang.CercaVoce("ComFal", mComFal)
            mComEs = Lang.CercaVoce("ComEs", mComEs)
            mIngressoStr = Lang.CercaVoce("IngressoStr", mIngressoStr)
            mUscitaStr = Lang.CercaVoce("UscitaStr", mUscitaStr)
            mManutStr = Lang.CercaVoce("ManutStr", mManutStr)
            mCalibrStr = Lang.CercaVoce("CalibrStr", mCalibrStr)
            mScadStr = Lang.CercaVoce("ScadStr", mScadStr)
            mScadFutStr = Lang.CercaVoce("ScadFutStr", mScadFutStr)
            mModConfIngr = Lang.CercaVoce("ModConfIngr", mModConfIngr)
            mModConfUsc = Lang.CercaVoce("ModConfUsc", mModConfUsc)
            mModConfTrend = Lang.CercaVoce("ModConfTrend", mModConfTrend)
            mModConfSinottici = Lang.CercaVoce("ModConfSinottici", mModConfSinottici)
            mModConfMail = Lang.CercaVoce("ModConfMail", mModConfMail)
            mModConfSms = Lang.CercaVoce("ModConfSms", mModConfSms)
            mModConfWeb = Lang.CercaVoce("ModConfWeb", mModConfWeb)
            mModConfUt = Lang.CercaVoce("ModConfUt", mModConfUt)
            mModConfOthers = Lang.CercaVoce("ModConfOthers", mModConfOthers)
            mModConfDB = Lang.CercaVoce("ModConfDB", mModConfDB)
            mModConfStato = Lang.CercaVoce("ModConfStato", mModConfStato)
            mModScadManut = Lang.CercaVoce("ModScadManut", mModScadManut)

            ' Menus
            ToolStripMenuItem1.Text = Lang.CercaVoce("ToolStripMenuItem1", ToolStripMenuItem1.Text)
            ' Menu captions use the control name as key with the designer text as fallback.
            LogoutToolStripMenuItem.Text = Lang.CercaVoce("LogoutToolStripMenuItem", LogoutToolStripMenuItem.Text)
            CaricaToolStripMenuItem.Text = Lang.CercaVoce("CaricaToolStripMenuItem", CaricaToolStripMenuItem.Text)
            SalvaVisualizzazioneToolStripMenuItem.Text = Lang.CercaVoce("SalvaVisualizzazioneToolStripMenuItem", SalvaVisualizzazioneToolStripMenuItem.Text)
            EsciToolStripMenuItem.Text = Lang.CercaVoce("EsciToolStripMenuItem", EsciToolStripMenuItem.Text)
            ConfiguraToolStripMenuItem.Text = Lang.CercaVoce("ConfiguraToolStripMenuItem", ConfiguraToolStripMenuItem.Text)
            IngressiToolStripMenuItem.Text = Lang.CercaVoce("IngressiToolStripMenuItem", IngressiToolStripMenuItem.Text)
            UsciteToolStripMenu.Text = Lang.CercaVoce("UsciteToolStripMenu", UsciteToolStripMenu.Text)
            PagineTrendToolStripMenuItem.Text = Lang.CercaVoce("PagineTrendToolStripMenuItem", PagineTrendToolStripMenuItem.Text)
            MenuSinottici.Text = Lang.CercaVoce("MenuSinottici", MenuSinottici.Text)
            MailToolStripMenuItem.Text = Lang.CercaVoce("MailToolStripMenuItem", MailToolStripMenuItem.Text)
            SmsToolStripMenuItem.Text = Lang.CercaVoce("SmsToolStripMenuItem", SmsToolStripMenuItem.Text)
            WebServerToolStripMenuItem.Text = Lang.CercaVoce("WebServerToolStripMenuItem", WebServerToolStripMenuItem.Text)
            UtentiToolStripMenuItem.Text = Lang.CercaVoce("UtentiToolStripMenuItem", UtentiToolStripMenuItem.Text)
            AltroToolStripMenuItem.Text = Lang.CercaVoce("AltroToolStripMenuItem", AltroToolStripMenuItem.Text)
            DatabaseToolStripMenuItem.Text = Lang.CercaVoce("DatabaseToolStripMenuItem", DatabaseToolStripMenuItem.Text)
            ViewMenu.Text = Lang.CercaVoce("ViewMenu", ViewMenu.Text)
            ToolBarToolStripMenuItem.Text = Lang.CercaVoce("ToolBarToolStripMenuItem", ToolBarToolStripMenuItem.Text)
            StatusBarToolStripMenuItem.Text = Lang.CercaVoce("StatusBarToolStripMenuItem", StatusBarToolStripMenuItem.Text)
            AnalogToolStripMenuItem.Text = Lang.CercaVoce("AnalogToolStripMenuItem", AnalogToolStripMenuItem.Text)
            ' Two menu items share keys: SinotticiMenuItem reuses "MenuSinottici" and
            ' RiepilogoIngressiToolStripMenuItem reuses "Riepilogo", so each pair always shows the
            ' same text.
            SinotticiMenuItem.Text = Lang.CercaVoce("MenuSinottici", SinotticiMenuItem.Text)
            AllarmiAttiviToolStripMenuItem.Text = Lang.CercaVoce("AllarmiAttiviToolStripMenuItem", AllarmiAttiviToolStripMenuItem.Text)
            RiepilogoIngressiToolStripMenuItem.Text = Lang.CercaVoce("Riepilogo", RiepilogoIngressiToolStripMenuItem.Text)
            ToolStripMenuItem2.Text = Lang.CercaVoce("ToolStripMenuItem2", ToolStripMenuItem2.Text)
            IngressiAnalogiciToolStripMenuItem.Text = Lang.CercaVoce("IngressiAnalogiciToolStripMenuItem", IngressiAnalogiciToolStripMenuItem.Text)
            AllarmiToolStripMenuItem.Text = Lang.CercaVoce("AllarmiToolStripMenuItem", AllarmiToolStripMenuItem.Text)
            StatisticheIngressiToolStripMenuItem.Text = Lang.CercaVoce("StatisticheIngressiToolStripMenuItem", StatisticheIngressiToolStripMenuItem.Text)
            GruppiToolStripMenuItem.Text = Lang.CercaVoce("GruppiToolStripMenuItem", GruppiToolStripMenuItem.Text)
            ToolStripMenuItem3.Text = Lang.CercaVoce("ToolStripMenuItem3", ToolStripMenuItem3.Text)
            StatoToolStripMenuItem.Text = Lang.CercaVoce("StatoToolStripMenuItem", StatoToolStripMenuItem.Text)
            AzioniNonEseguiteToolStripMenuItem.Text = Lang.CercaVoce("AzioniNonEseguiteToolStripMenuItem", AzioniNonEseguiteToolStripMenuItem.Text)
            LogEventiToolStripMenuItem.Text = Lang.CercaVoce("LogEventiToolStripMenuItem", LogEventiToolStripMenuItem.Text)
            ManutenzioneToolStripMenuItem.Text = Lang.CercaVoce("ManutenzioneToolStripMenuItem", ManutenzioneToolStripMenuItem.Text)
            GestioneScadenzeToolStripMenuItem.Text = Lang.CercaVoce("GestioneScadenzeToolStripMenuItem", GestioneScadenzeToolStripMenuItem.Text)
            StatoIngressiUsciteToolStripMenuItem.Text = Lang.CercaVoce("StatoIngressiUsciteToolStripMenuItem", StatoIngressiUsciteToolStripMenuItem.Text)
            GestioneInterventiToolStripMenuItem.Text = Lang.CercaVoce("GestioneInterventiToolStripMenuItem", GestioneInterventiToolStripMenuItem.Text)
            GestioneMagazzinoToolStripMenuItem.Text = Lang.CercaVoce("GestioneMagazzinoToolStripMenuItem", GestioneMagazzinoToolStripMenuItem.Text)
            WindowsMenu.Text = Lang.CercaVoce("WindowsMenu", WindowsMenu.Text)
            CascadeToolStripMenuItem.Text = Lang.CercaVoce("CascadeToolStripMenuItem", CascadeToolStripMenuItem.Text)
            TileVerticalToolStripMenuItem.Text = Lang.CercaVoce("TileVerticalToolStripMenuItem", TileVerticalToolStripMenuItem.Text)
            TileHorizontalToolStripMenuItem.Text = Lang.CercaVoce("TileHorizontalToolStripMenuItem", TileHorizontalToolStripMenuItem.Text)
            CloseAllToolStripMenuItem.Text = Lang.CercaVoce("CloseAllToolStripMenuItem", CloseAllToolStripMenuItem.Text)
            ArrangeIconsToolStripMenuItem.Text = Lang.CercaVoce("ArrangeIconsToolStripMenuItem", ArrangeIconsToolStripMenuItem.Text)
            ContentsToolStripMenuItem.Text = Lang.CercaVoce("ContentsToolStripMenuItem", ContentsToolStripMenuItem.Text)
            IndexToolStripMenuItem.Text = Lang.CercaVoce("IndexToolStripMenuItem", IndexToolStripMenuItem.Text)
            SearchToolStripMenuItem.Text = Lang.CercaVoce("SearchToolStripMenuItem", SearchToolStripMenuItem.Text)
            MenuAttivazione.Text = Lang.CercaVoce("MenuAttivazione", MenuAttivazione.Text)
            AboutToolStripMenuItem.Text = Lang.CercaVoce("AboutToolStripMenuItem", AboutToolStripMenuItem.Text)

            ' Toolbar
            bLogout.ToolTipText = Lang.CercaVoce("bLogout", bLogout.ToolTipText)
            ' Toolbar buttons get only tooltips translated, keyed by control name with the current
            ' tooltip as fallback.
            bCarica.ToolTipText = Lang.CercaVoce("bCarica", bCarica.ToolTipText)
            SaveToolStripButton.ToolTipText = Lang.CercaVoce("SaveToolStripButton", SaveToolStripButton.ToolTipText)
            bConfIngr.ToolTipText = Lang.CercaVoce("bConfIngr", bConfIngr.ToolTipText)
            bUscite.ToolTipText = Lang.CercaVoce("bUscite", bUscite.ToolTipText)
            bConfTrend.ToolTipText = Lang.CercaVoce("bConfTrend", bConfTrend.ToolTipText)
            ButtonSinottici.ToolTipText = Lang.CercaVoce("ButtonSinottici", ButtonSinottici.ToolTipText)
            bConfMail.ToolTipText = Lang.CercaVoce("bConfMail", bConfMail.ToolTipText)
            bConfSms.ToolTipText = Lang.CercaVoce("bConfSms", bConfSms.ToolTipText)
            bConfWeb.ToolTipText = Lang.CercaVoce("bConfWeb", bConfWeb.ToolTipText)
            bConfUtenti.ToolTipText = Lang.CercaVoce("bConfUtenti", bConfUtenti.ToolTipText)
            bConfAltro.ToolTipText = Lang.CercaVoce("bConfAltro", bConfAltro.ToolTipText)
            tsDatabase.ToolTipText = Lang.CercaVoce("tsDatabase", tsDatabase.ToolTipText)
            tsRiepilogo.ToolTipText = Lang.CercaVoce("tsRiepilogo", tsRiepilogo.ToolTipText)
            tsAllarmiAttivi.ToolTipText = Lang.CercaVoce("tsAllarmiAttivi", tsAllarmiAttivi.ToolTipText)
            bStoricoAna.ToolTipText = Lang.CercaVoce("bStoricoAna", bStoricoAna.ToolTipText)
            bStoricoAll.ToolTipText = Lang.CercaVoce("bStoricoAll", bStoricoAll.ToolTipText)
            StatisticheToolStripButton.ToolTipText = Lang.CercaVoce("StatisticheToolStripButton", StatisticheToolStripButton.ToolTipText)
            bStato.ToolTipText = Lang.CercaVoce("bStato", bStato.ToolTipText)
            bAzioni.ToolTipText = Lang.CercaVoce("bAzioni", bAzioni.ToolTipText)
            bLog.ToolTipText = Lang.CercaVoce("bLog", bLog.ToolTipText)
            bScadenze.ToolTipText = Lang.CercaVoce("bScadenze", bScadenze.ToolTipText)
            bStatoIngressiUscite.ToolTipText = Lang.CercaVoce("bStatoIngressiUscite", bStatoIngressiUscite.ToolTipText)
            bInterventi.ToolTipText = Lang.CercaVoce("bInterventi", bInterventi.ToolTipText)
            bMagazzino.ToolTipText = Lang.CercaVoce("bMagazzino", bMagazzino.ToolTipText)
        End If

        ' Shared texts come from the "Generali" section; mMsgBoxCap is copied from gMsgBoxCap so
        ' both captions match. If the section is missing, each keeps its earlier value.
        If Lang.SetSection("Generali") = True Then
            gMsgBoxCap = Lang.CercaVoce("MsgBoxCap", gMsgBoxCap)
            gNessuno = Lang.CercaVoce("Nessuno", gNessuno)
            mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", mMsgBoxTitle)
            mMsgBoxCap = gMsgBoxCap
            mErrore = Lang.CercaVoce("Errore", mErrore)
        End If

        ' Only mNoLevel is read from the "fAllarmiAttivi" section.
        If Lang.SetSection("fAllarmiAttivi") = True Then
            mNoLevel = Lang.CercaVoce("NoLevel", mNoLevel)
        End If

        ' The language is forwarded to the other modules even when none of the sections above was
        ' found, so they can apply their own sections.
        ConfigurazioneCanali.VariabiliGlobali.UpdateLanguage(Lang)
        ConfigurazioneCanali.cListaCriticita.UpdateLanguage(Lang)

        ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(Lang)

    End Sub

End Class
