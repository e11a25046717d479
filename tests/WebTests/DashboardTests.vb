Imports System.Text.RegularExpressions
Imports Xunit

<Collection("Site")>
Public Class DashboardTests
    Private ReadOnly mSite As Site

    Public Sub New(ByVal s As Site)
        mSite = s
    End Sub

    ''' <summary>Opens the active alarms panel, ticks the alarm Id and presses Accetta; returns the callback's reply.</summary>
    Private Function Accetta(ByVal b As Browser, ByVal Id As Integer) As String
        b.Login("mario", "pw1")
        b.Get("MainView.aspx")
        b.Post("MainView.aspx", New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$Menu1"}, {"__EVENTARGUMENT", "1_3"}})
        Dim html As String = b.Get("MainView.aspx")
        Dim ck As String = Regex.Match(html, "name=""([^""]+CheckBoxButton)"" /></td><td>" & Id & "</td>").Groups(1).Value
        Dim uc As String = ck.Substring(0, ck.IndexOf("$GridView1$"))
        b.Post("MainView.aspx", New Dictionary(Of String, String) From {{ck, "on"}, {uc & "$bAccetta", "Accetta"}})
        Return b.Post("MainView.aspx", New Dictionary(Of String, String) From {{"__CALLBACKID", uc}, {"__CALLBACKPARAM", ""}})
    End Function

    Private Function NuovoAllarme(ByVal Ingresso As String) As Integer
        Return CInt(mSite.Esegui("INSERT INTO AllarmiAttivi (AA_DataOra, AA_IDIngresso, AA_TipoAll, AA_Codice, AA_Descr, AA_Utente) VALUES (GETDATE(), '" & Ingresso & "', '" &
            ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(ConfigurazioneCanali.cIngresso.TIPO_ALLARME.HI) & "', 0, 'Alta', 0); SELECT MAX(AA_IDAllarme) FROM AllarmiAttivi"))
    End Function

    <Fact>
    Public Sub AllarmiAttivi_AccettaSenzaNotaInserisceIlComando()
        Dim id As Integer = NuovoAllarme("A5")
        Dim prima As Integer = CInt(mSite.Esegui("SELECT COUNT(*) FROM Comandi"))
        Accetta(New Browser(mSite.Url), id)
        Assert.Equal(prima + 1, CInt(mSite.Esegui("SELECT COUNT(*) FROM Comandi")))
        Assert.Equal(CInt(ModuloGestioneComandi.cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME), CInt(mSite.Esegui("SELECT CM_Comando FROM Comandi ORDER BY CM_ID DESC")))
    End Sub

    <Fact>
    Public Sub AllarmiAttivi_NotaRichiestaLaChiedeIlBrowser()
        mSite.Esegui("INSERT INTO Criticita (CR_ID, CR_Nome, CR_RichiediNotaAcc, CR_Invio, CR_Accetta, CR_TipoRipeti, CR_MinRipeti) VALUES (9, 'Con nota', 1, 0, 0, 0, 0)")
        Dim c As New ConfigurazioneCanali.cConfCanali With {.ConnectionString = mSite.ConnStr("CEAMTF_CONFIG")}
        Assert.True(c.CaricaDati(), c.ExMessage)
        Dim n5 As New ConfigurazioneCanali.cMainIngresso With {.ID = "N5", .Abilitato = True}
        n5.Allarme(0) = ConfigurazioneCanali.cIngresso.TIPO_ALLARME.HI
        n5.Criticita(0) = 9
        c.Inserisci(n5)
        Assert.True(c.SalvaDati(), c.ExMessage)
        Dim id As Integer = NuovoAllarme("N5")
        Dim prima As Integer = CInt(mSite.Esegui("SELECT COUNT(*) FROM Comandi"))
        ' The reply names the alarm, so the browser opens Note.aspx for it; no command yet.
        Assert.Contains(";" & id, Accetta(New Browser(mSite.Url), id))
        Assert.Equal(prima, CInt(mSite.Esegui("SELECT COUNT(*) FROM Comandi")))
    End Sub

    <Fact>
    Public Sub StoricoAllarmi_DataVuotaMostraIlMessaggio()
        Dim b As New Browser(mSite.Url)
        b.Login("mario", "pw1")
        b.Get("StoricoAllarmi.aspx")
        Dim html As String = b.Post("StoricoAllarmi.aspx", New Dictionary(Of String, String) From {
            {"__EVENTTARGET", "ctl00$ContentPlaceHolder2$tbDa"}, {"ctl00$ContentPlaceHolder2$tbDa", ""}})
        Assert.Contains("alert('Data di Inizio non valida!')", html)
    End Sub
End Class

<Collection("Site")>
Public Class RiepilogoIngressiTests
    Private ReadOnly mSite As Site

    Public Sub New(ByVal s As Site)
        mSite = s
    End Sub

    <Fact>
    Public Sub RiepilogoIngressi_ValoreAssenteMostraLaCasellaVuota()
        Dim c As New ConfigurazioneCanali.cConfCanali With {.ConnectionString = mSite.ConnStr("CEAMTF_CONFIG")}
        Assert.True(c.CaricaDati(), c.ExMessage)
        c.Inserisci(New ConfigurazioneCanali.cMainIngresso With {.ID = "R9", .Abilitato = True})
        Assert.True(c.SalvaDati(), c.ExMessage)
        ' -10000 is the "no value" marker: the tile shows it as an empty value.
        mSite.Esegui("INSERT INTO ValoriAttuali (VA_ID, VA_Valore, VA_ComResult, VA_Tempo) VALUES ('R9', -10000, 0, GETDATE())")
        Dim b As New Browser(mSite.Url)
        b.Login("mario", "pw1")
        b.Get("MainView.aspx")
        b.Post("MainView.aspx", New Dictionary(Of String, String) From {{"__EVENTTARGET", "ctl00$Menu1"}, {"__EVENTARGUMENT", "1_2"}})
        Dim html As String = b.Get("MainView.aspx")
        Dim m As Match = Regex.Match(html, ">R9</span>[\s\S]*?_lVal""[^>]*>([^<]*)</span>")
        Assert.True(m.Success)
        Assert.Equal("", m.Groups(1).Value)
    End Sub
End Class

<Collection("Site")>
Public Class CambioPasswordTests
    Private ReadOnly mSite As Site

    Public Sub New(ByVal s As Site)
        mSite = s
    End Sub

    <Fact>
    Public Sub CambioPassword_TroppoCortaMostraSoloLaRegola()
        Dim g As New ClassiGen.cGen
        g.ConnectionString = mSite.ConnStr("CEAMTF_CONFIG")
        Dim prima As String = ""
        g.LeggiProprieta("MinLenPass", prima)
        g.ScriviProprieta("MinLenPass", "8")
        Try
            Dim pw As String = New ClassiBase.cCrypto("<CHIAVE_CRITTOGRAFIA>").EncryptData("old2")
            mSite.Esegui("INSERT INTO Utenti (US_ID, US_Nome, US_Livello, US_Password, US_ModificaPrima, US_IntervalloScadenza, US_Abilitato, US_Modificato, US_Attivo) VALUES (21, 'luca', 1, '" & pw & "', 1, 0, 1, 0, 1)")
            Dim b As New Browser(mSite.Url)
            b.Login("luca", "old2")
            b.Get("ChangePassword.aspx")
            Const P As String = "ctl00$ContentPlaceHolder2$ChangePassword1$ChangePasswordContainerID$"
            Dim html As String = b.Post("ChangePassword.aspx", New Dictionary(Of String, String) From {
                {P & "CurrentPassword", "old2"}, {P & "NewPassword", "corta1"}, {P & "ConfirmNewPassword", "corta1"}, {P & "ChangePasswordPushButton", "Change Password"}})
            ' Only the rule is shown, not the control's own failure for a change it should not try.
            Assert.Contains("La nuova password deve essere di almeno 8 caratteri", html)
            Assert.DoesNotContain("Password incorrect", html)
        Finally
            g.ScriviProprieta("MinLenPass", If(prima = "", "1", prima))
        End Try
    End Sub
End Class

<Collection("Site")>
Public Class EsportaStoricoTests
    Private ReadOnly mSite As Site

    Public Sub New(ByVal s As Site)
        mSite = s
    End Sub

    <Fact>
    Public Sub StoricoAllarmi_EsportaConDataVuotaMostraIlMessaggio()
        Dim b As New Browser(mSite.Url)
        b.Login("mario", "pw1")
        b.Get("StoricoAllarmi.aspx")
        Dim html As String = b.Post("StoricoAllarmi.aspx", New Dictionary(Of String, String) From {
            {"ctl00$ContentPlaceHolder2$tbDa", ""}, {"ctl00$ContentPlaceHolder2$tbA", "01/01/26 00:00:00"},
            {"ctl00$ContentPlaceHolder2$ddlEsporta", "Excel"},
            {"ctl00$ContentPlaceHolder2$bEsporta.x", "1"}, {"ctl00$ContentPlaceHolder2$bEsporta.y", "1"}})
        ' The page comes back with the message, not an empty report as a download.
        Assert.StartsWith("text/html", b.ContentType)
        Assert.Contains("alert('Data di Inizio non valida!')", html)
    End Sub

    <Fact>
    Public Sub StoricoAllarmi_EsportaConGruppiTieneGliIngressiTolti()
        mSite.Esegui("INSERT INTO StoricoAllarmi (SA_DataOra, SA_IDIngresso, SA_TipoAll, SA_Codice, SA_Descr, SA_Utente) VALUES (DATEADD(hour, -1, GETDATE()), 'TOLTO8', 'H', 0, 'Alta', 7)")
        Dim g As New ClassiGen.cGen With {.ConnectionString = mSite.ConnStr("CEAMTF_CONFIG")}
        Dim prima As String = ""
        g.LeggiProprieta("AbilitaGruppi", prima)
        g.ScriviProprieta("AbilitaGruppi", "Si")
        Try
            ' mario has no group rows, so he is in group "1": the grid lists the alarm of the input
            ' no longer configured, and so must the report.
            Dim b As New Browser(mSite.Url)
            b.Login("mario", "pw1")
            Dim campi As New Dictionary(Of String, String) From {
                {"ctl00$ContentPlaceHolder2$ddlEsporta", "Excel"},
                {"ctl00$ContentPlaceHolder2$bEsporta.x", "1"}, {"ctl00$ContentPlaceHolder2$bEsporta.y", "1"}}
            For Each m As Match In Regex.Matches(b.Get("StoricoAllarmi.aspx"), "value=""([^""]*)""[^>]*name=""(ctl00\$ContentPlaceHolder2\$tb(?:Da|A))""")
                campi(m.Groups(2).Value) = m.Groups(1).Value
            Next
            Assert.Equal(5, campi.Count)
            b.Post("StoricoAllarmi.aspx", campi)
            Assert.StartsWith("application/vnd.ms-excel", b.ContentType)
            Assert.Contains("TOLTO8", b.Html)
        Finally
            g.ScriviProprieta("AbilitaGruppi", If(prima = "", "No", prima))
        End Try
    End Sub
End Class
