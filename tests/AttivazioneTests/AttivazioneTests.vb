Imports System.Configuration
Imports System.IO
Imports AttivazioneProdotti
Imports Microsoft.Win32
Imports Xunit
Imports SA = AttivazioneProdotti.cAttivazione.STATO_ATTIVAZIONE

' Licence check and activation wizard. Mono's registry goes to a temporary folder (MONO_REGISTRY_PATH)
' holding a made-up ProductID, so the machine code can be computed; no key is made anywhere.
' The wizard talks to the refusing stand-in stubs/LicenceServer. Needs xvfb-run -a.
Public Class AttivazioneTests
    ''' <summary>
    ''' The variable is set before Registry.LocalMachine is first used in this class, so the
    ''' ProductID lands in the new folder; the setting override below also runs before any test of
    ''' the class uses AttivazioneProdotti.
    ''' </summary>
    Shared Sub New()
        Dim reg As String = Path.Combine(Path.GetTempPath(), "attreg-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", reg)
        Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows NT\CurrentVersion").SetValue("ProductID", "55274-642-1234567-23456")
        ' Mono reads application settings only from the entry program's config (the test host here), so
        ' the service URL of the program's own config (UtenteMDI's app.config) is handed to AttivazioneProdotti's My.Settings as the program's would be.
        Const nome As String = "AttivazioneProdotti_it_ceamsupport_www_Service"
        ' If the test host's config lacks this section, sez is Nothing and the next lines throw,
        ' failing the shared constructor and with it every test here.
        Dim sez = CType(ConfigurationManager.GetSection("applicationSettings/AttivazioneProdotti.My.MySettings"), ClientSettingsSection)
        ' MySettings is Friend to AttivazioneProdotti, so its shared Default instance is reached
        ' by reflection through cAttivazione's assembly.
        Dim impostazioni = CType(GetType(cAttivazione).Assembly.GetType("AttivazioneProdotti.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        ' The indexer changes only the value held in memory by this process; no config file is
        ' rewritten.
        impostazioni(nome) = sez.Settings.Get(nome).Value.ValueXml.InnerText
    End Sub

    Private Shared Function NuovaAtt(installTime As Date) As cAttivazione
        Return New cAttivazione With {.SoftwareKey = "Test" & Guid.NewGuid().ToString("N"), .InstallTime = installTime}
    End Function

    ''' <summary>
    ''' Find also searches nested containers; indexing with (0) throws when no control has that
    ''' name, so a renamed control fails the test right here.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ' Answers each newly shown modal form as a user would, while body runs the wizard.
    Private Shared Sub Rispondi(risposta As Action(Of Form), body As Action)
        ' Remembers the form already answered, so a form that stays open across several ticks gets
        ' risposta only once.
        Dim visto As Form = Nothing
        ' A Windows Forms timer ticks on the UI thread, whose message loop keeps running inside
        ' the wizard's modal ShowDialog calls, so answers arrive while body waits.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The last visible open form is the most recently shown one still
                               ' on screen.
                               Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
                               ' BeginInvoke posts risposta to run after this Tick handler returns
                               ' rather than inside it.
                               If f IsNot Nothing AndAlso f IsNot visto Then visto = f : f.BeginInvoke(risposta, f)
                           End Sub
        t.Start()
        Try
            body()
        Finally
            ' Stopped in Finally so a failing body leaves no timer answering the forms of later
            ' tests.
            t.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub TrialInside30DaysIsActive()
        ' Ten days into the 30-day trial, ControllaProva reports 19 days left, one fewer than 30 -
        ' 10.
        Dim a As cAttivazione = NuovaAtt(Now.AddDays(-10))
        Assert.Equal(SA.SA_TRIAL_ACT, a.ControllaAttivazione())
        Assert.Equal("TRIAL 30 DAYS", a.Licenza)
        Dim giorni As Integer
        Assert.True(ucAttivazioneTemporanea.ControllaProva(a.InstallTime, giorni))
        Assert.Equal(19, giorni)
    End Sub

    <Fact>
    Public Sub TrialPast30DaysIsExpiredAndRaisesScaduto()
        ' Thirty-one days back is past the trial; Scaduto must be raised inside Start itself, as
        ' the flag is checked right after without waiting.
        Assert.Equal(SA.SA_TRIAL_NO, NuovaAtt(Now.AddDays(-31)).ControllaAttivazione())
        Dim uc As New ucAttivazioneTemporanea With {.InstallTime = Now.AddDays(-31)}
        Dim scaduto As Boolean = False
        AddHandler uc.Scaduto, Sub() scaduto = True
        uc.Start()
        Assert.True(scaduto)
    End Sub

    <Fact>
    Public Sub FutureInstallTimeCountsAsExpired()
        ' An install time after now counts as expired, not as a fresh trial.
        Assert.Equal(SA.SA_TRIAL_NO, NuovaAtt(Now.AddDays(1)).ControllaAttivazione())
    End Sub

    <Fact>
    Public Sub StoredKeyThatFailsTheCheckIsNotActivated()
        Dim a As cAttivazione = NuovaAtt(Now)
        ' With a failing serial and key stored the status is SA_NO, although an install time of
        ' now alone would give a running trial.
        a.SerialKey = "SN-0001"
        a.ActKey = "ABCDE12345FGHIJ67890"
        Assert.True(a.SetSerialKeyToReg() And a.SetActKeyToReg())
        Assert.Equal(SA.SA_NO, a.ControllaAttivazione())
        Dim info As String = Nothing
        ' Without arguments AttivaProdotto shows a form that only informs; the answer keeps its
        ' lInfo text and leaves through bEsci, and the call returns False.
        Rispondi(Sub(f)
                     info = Ctl(Of Label)(f, "lInfo").Text
                     Ctl(Of Button)(f, "bEsci").PerformClick()
                 End Sub, Sub() Assert.False(a.AttivaProdotto()))
        Assert.StartsWith("Il prodotto non è ancora attivato", info)
    End Sub

    <Fact>
    Public Sub WizardAgainstRefusingServerLeavesProductUnactivated()
        ' The proxy is built only to read its configured Url; requiring a loopback host keeps the
        ' test off any remote service, and its port is where the script is told to listen.
        Dim url As New Uri(New it.ceamsupport.www.Service().Url)
        Assert.Equal("127.0.0.1", url.Host)
        Dim log As String = Path.GetTempFileName()
        Dim psi As New ProcessStartInfo("python3", String.Format("""{0}"" {1} ""{2}""", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "licence_server.py"), url.Port, log)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Dim srv As Process = Process.Start(psi)
        Try
            srv.StandardOutput.ReadLine() ' once it listens
            Dim a As cAttivazione = NuovaAtt(Now)
            Dim esito As String = "", res As Boolean = True
            Rispondi(Sub(f)
                         Select Case f.GetType().Name
                             Case "fSceltaAttivazione"
                             Case "fSerialKey" : Ctl(Of TextBox)(f, "tbSK").Text = "SN-0001"
                             Case "fDatiAzienda" : Ctl(Of TextBox)(f, "tbNome").Text = "Mario" : Ctl(Of TextBox)(f, "tbAzienda").Text = "Ditta"
                             ' fFine has bFine instead of bAvanti, hence the Return before the
                             ' shared click below.
                             Case "fFine" : esito = Ctl(Of Label)(f, "lInfo").Text : Ctl(Of Button)(f, "bFine").PerformClick() : Return
                             Case Else : f.DialogResult = DialogResult.Cancel : Return ' connection error box
                         End Select
                         Ctl(Of Button)(f, "bAvanti").PerformClick()
                     End Sub, Sub() res = a.AttivaProdotto(True, False))
            Assert.False(res)
            Assert.StartsWith("Attivazione non riuscita", esito)
            ' The log shows the serial actually reached the server before the activation was
            ' refused.
            Assert.Contains("AttivaProdottoLicenza NumSerie=SN-0001", File.ReadAllText(log))
            Assert.False(a.GetActKeyFromReg())
            ' With no activation key stored, an install time of now keeps the product in trial.
            Assert.Equal(SA.SA_TRIAL_ACT, a.ControllaAttivazione())
        Finally
            ' Killed and awaited so the port is free again before another test starts.
            srv.Kill()
            srv.WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub TypedKeyIsRejected()
        Dim a As cAttivazione = NuovaAtt(Now)
        ' testi gets the lInfo text each time fInsChiaveAttivazione is shown.
        Dim testi As New List(Of String), res As Boolean = True
        Rispondi(Sub(f)
                     Select Case f.GetType().Name
                         ' With rbTel checked the wizard goes on to fInsChiaveAttivazione, where
                         ' the key is typed.
                         Case "fSceltaAttivazione" : Ctl(Of RadioButton)(f, "rbTel").Checked = True
                         Case "fSerialKey" : Ctl(Of TextBox)(f, "tbSK").Text = "SN-0001"
                         Case "fDatiAzienda" : Ctl(Of TextBox)(f, "tbNome").Text = "Mario" : Ctl(Of TextBox)(f, "tbAzienda").Text = "Ditta"
                         Case "fInsChiaveAttivazione"
                             testi.Add(Ctl(Of Label)(f, "lInfo").Text)
                             ' First showing: type a key and advance; second showing, after the
                             ' rejection: cancel.
                             If testi.Count = 1 Then
                                 Ctl(Of TextBox)(f, "tbKey1").Text = "ABCDE12345FGHIJ67890"
                             Else
                                 Ctl(Of Button)(f, "bAnnulla").PerformClick() : Return
                             End If
                         Case Else : f.DialogResult = DialogResult.Yes : Return ' "abandon activation?"
                     End Select
                     Ctl(Of Button)(f, "bAvanti").PerformClick()
                 End Sub, Sub() res = a.AttivaProdotto(True, False))
        Assert.False(res)
        ' Exactly two showings: the prompt, then the rejection of the typed key.
        Assert.Equal(2, testi.Count)
        Assert.StartsWith("La password di attivazione", testi(0))
        Assert.StartsWith("Chiave di attivazione non corretta", testi(1))
        Assert.False(a.GetActKeyFromReg())
    End Sub
End Class
