Imports System.IO
Imports ConfigurazioneCanali
Imports UtenteMDI
Imports Xunit

' The action thread and the main loop of the running program: a queued alarm action sent by mail
' (aiosmtpd) and by SMS (stubs/GsmModem), and a command inserted as the web does.
Partial Public Class AvvioTests

    ''' <summary>
    ''' Saves input T1 with the same always-active HI alarm at -20, with Att as the activity of that
    ''' alarm.
    ''' </summary>
    Private Sub IngressoInAllarme(ByVal Att As cIngresso.TIPO_ATTIVITA)
        Dim l As New cListaIngressi With {.ConnectionString = mDb.Conf, .MaxIngressi = 10}
        Dim i As New cMainIngresso With {.ID = "T1", .Descrizione = "Cella", .TipoIngresso = cIngresso.TIPO_INGRESSO.ANALOGICO, .TempoCampionamento = 1}
        i.Allarme(0) = cIngresso.TIPO_ALLARME.HI
        i.SetPoint(0) = -20
        i.Attivita1(0) = Att
        l.Inserisci(i)
        Assert.True(l.SalvaDati(), l.ExMessage)
    End Sub

    <Fact>
    Public Sub AzioneAllarme_InviataPerMailEPerSms()
        ' Walks up from the test binaries until it finds the folder with the modem stub.
        Dim stubs As String = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        While Not Directory.Exists(Path.Combine(stubs, "stubs/GsmModem"))
            stubs = Path.GetDirectoryName(stubs)
        End While
        Dim maildir As String = Path.Combine(Path.GetTempPath(), "mdimail-" & Guid.NewGuid.ToString("N"))
        ' The process id keeps the serial path apart from other runs.
        Dim tty As String = "/dev/ttyUSBmdi" & Process.GetCurrentProcess().Id
        Dim rec As String = maildir & ".jsonl"
        Dim porta As Integer = PortaLibera()
        ' aiosmtpd's Mailbox handler stores each message in the Maildir at maildir, which gains a
        ' "new" folder once mail arrives.
        Dim smtp As Process = Avvia("-m", porta, "aiosmtpd", "-n", "-l", "127.0.0.1:" & porta, "-c", "aiosmtpd.handlers.Mailbox", maildir)
        Dim modem As Process = Avvia(Path.Combine(stubs, "stubs/GsmModem/gsm_modem.py"), 0, tty, rec)
        Try
            ' With the asserts below, %i becomes the input id T1 and %a the alarm type H.
            Dim m As New ModuloMail.cInvioMail With {.ConnectionString = mDb.Conf, .ServerSMTP = "127.0.0.1", .ServerPort = porta, .SenderAccount = "impianto@example.com", .Soggetto = "Allarme", .Body = "Ingresso %i, Allarme %a", .UserName = "", .Password = "", .Domain = ""}
            m.Inserisci(New ModuloMail.cSingleMail With {.ID = 1, .Indirizzo = "turno@example.com"})
            Assert.True(m.SalvaDati(), m.ExMessage)
            Dim s As New InvioSms.cSms With {.ConnectionString = mDb.Conf, .Porta = tty, .BaudRate = 9600, .Timeout = 5000, .Soggetto = "Ingresso %i, Allarme %a"}
            s.Inserisci(New InvioSms.cSingleSms With {.ID = 1, .Numero = "+393331112222"})
            Assert.True(s.SalvaDati(), s.ExMessage)
            IngressoInAllarme(cIngresso.TIPO_ATTIVITA.ALLARME)

            Dim f As MainForm = Finestra()
            f.Show()
            ' Waits until one mail has arrived and the modem stub has written its record file.
            Attendi(Function() Directory.Exists(Path.Combine(maildir, "new")) AndAlso Directory.GetFiles(Path.Combine(maildir, "new")).Length > 0 AndAlso File.Exists(rec))
            ' The form is closed before the files are read, so its threads have stopped.
            f.Close()
            Assert.Contains("Ingresso T1, Allarme H", File.ReadAllText(Directory.GetFiles(Path.Combine(maildir, "new")).Single()))
            ' Exactly one SMS line must be recorded, with the number and the filled-in text.
            Assert.Equal({"{""number"": ""+393331112222"", ""text"": ""Ingresso T1, Allarme H""}"}, File.ReadAllLines(rec))
        Finally
            Ferma(smtp)
            Ferma(modem)
            ' Removes the serial path the test used.
            File.Delete(tty)
        End Try
    End Sub

    <Fact>
    Public Sub ComandoWeb_AccettazioneAllarme_EseguitoDalCicloPrincipale()
        ' No activity is configured, so the alarm sends nothing and only the command changes it.
        IngressoInAllarme(cIngresso.TIPO_ATTIVITA.NESSUNA)
        Dim f As MainForm = Finestra()
        f.Show()
        ' The HI alarm's own row: a communication alarm of the same input may stand beside it.
        Attendi(Function() Conta(mDb.Conf, "SELECT COUNT(*) FROM AllarmiAttivi WHERE AA_IDIngresso = 'T1' AND AA_TipoAll = 'H'") > 0)
        Dim num As Integer = Conta(mDb.Conf, "SELECT AA_IDAllarme FROM AllarmiAttivi WHERE AA_IDIngresso = 'T1' AND AA_TipoAll = 'H'")
        Dim web As New ModuloGestioneComandi.cComandi With {.ConnectionString = mDb.Conf}
        ' The arguments give the input, the alarm type, the alarm id and a user with ID 7.
        Dim id As Long = web.InserisciComando(ModuloGestioneComandi.cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, New Object() {"T1", "H", num, New GestioneUtenti.cUtente With {.ID = 7}, ""})
        ' Waits until the command's state drops below 1, then requires exactly 0.
        Attendi(Function() web.ControllaComando(id) < 1)
        f.Close()
        Assert.Equal(0, web.ControllaComando(id))
        ' The accepting user's ID is written on the alarm row.
        Assert.Equal(7, Conta(mDb.Conf, "SELECT AA_Utente FROM AllarmiAttivi WHERE AA_IDAllarme = " & num))
    End Sub
End Class
