Imports System.IO
Imports ModuloMail
Imports Xunit

' Mail through System.Net.Mail to Debian's aiosmtpd on 127.0.0.1, which stores what it gets in a Maildir.
Public Class MailTests
    Implements IDisposable

    ''' <summary>
    ''' The Mailbox handler keeps what it receives in this directory, which is unique per test.
    ''' </summary>
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "maildir-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mPort As Integer = PortaLibera()
    Private ReadOnly mSmtp As Process

    Public Sub New()
        ' aiosmtpd prints no ready line, so the port is passed and Avvia polls it until it accepts
        ' connections; -n skips setuid, -l sets the listen address, -c names the handler class
        ' with its directory.
        mSmtp = Avvia("-m", mPort, "aiosmtpd", "-n", "-l", "127.0.0.1:" & mPort, "-c", "aiosmtpd.handlers.Mailbox", mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(mSmtp)
    End Sub

    ''' <summary>
    ''' Maildir puts newly delivered messages under new; before any delivery the folder is absent
    ''' and an empty array is returned.
    ''' </summary>
    Private Function Ricevute() As String()
        Dim d As String = Path.Combine(mDir, "new")
        Return If(Directory.Exists(d), Directory.GetFiles(d).Select(Function(f) File.ReadAllText(f)).ToArray(), New String() {})
    End Function

    <Fact>
    Public Sub AlarmMailReachesTheServerWithSubjectAndBody()
        Dim m As New cInvioMail With {.ServerSMTP = "127.0.0.1", .ServerPort = mPort, .SenderAccount = "impianto@example.com", .Soggetto = "Allarme Impianto Nord"}
        m.Inserisci(New cSingleMail With {.ID = 1, .Indirizzo = "turno@example.com"})
        ' The recipient is inactive; Single below fails if it also got a message.
        m.Inserisci(New cSingleMail With {.ID = 2, .Indirizzo = "spento@example.com", .Attivo = False})
        Assert.True(m.InviaMailAllarme(False, New SortedList, "Ingresso T1, Allarme HI"), m.ExMessage)
        Dim msg As String = Ricevute().Single()
        Assert.Contains("Subject: Allarme Impianto Nord", msg)
        Assert.Contains("To: turno@example.com", msg)
        Assert.Contains("Ingresso T1, Allarme HI", msg)
    End Sub

    <Fact>
    Public Sub AlarmMailFailsIfAnEarlierRecipientFailsAndStillReachesTheOthers()
        Dim m As New cInvioMail With {.ServerSMTP = "127.0.0.1", .ServerPort = mPort, .SenderAccount = "impianto@example.com", .Soggetto = "Allarme Impianto Nord"}
        ' The first address has no domain part, so sending to it is expected to fail.
        m.Inserisci(New cSingleMail With {.ID = 1, .Indirizzo = "mario.rossi"})
        m.Inserisci(New cSingleMail With {.ID = 2, .Indirizzo = "turno@example.com"})
        ' The overall result is False, yet the later recipient still receives its message.
        Assert.False(m.InviaMailAllarme(False, New SortedList, "Ingresso T1, Allarme HI"))
        Assert.Contains("To: turno@example.com", Ricevute().Single())
    End Sub

    <Fact>
    Public Sub SavedSettingsReloadServerAndRecipientsWithThePasswordEncrypted()
        Dim conn As String = Nothing
        ' AvviaDb returns the configuration database's connection string through conn.
        Dim db As StandIn = AvviaDb(conn)
        Try
            Dim m As New cInvioMail With {.ConnectionString = conn, .ServerSMTP = "127.0.0.1", .ServerPort = mPort, .SenderAccount = "impianto@example.com",
                .Soggetto = "Allarme Impianto Nord", .AbilitaCredenziali = True, .UserName = "impianto", .Password = "Segreta1", .Domain = ""}
            m.Inserisci(New cSingleMail With {.ID = 1, .Indirizzo = "turno@example.com", .Nome = "Turno"})
            Assert.True(m.SalvaDati(), m.ExMessage)
            Dim salvata As String = ""
            ' The test expects 0 from LeggiProprieta when the setting is found.
            Assert.Equal(0, New ClassiGen.cGen With {.ConnectionString = conn}.LeggiProprieta("SMTPPassword", salvata))
            Assert.NotEqual("Segreta1", salvata)
            ' The stored password differs from the plain text but decrypts back to it with
            ' cCrypto.
            Assert.Equal("Segreta1", New ClassiBase.cCrypto("CRYPTO_KEY_PLACEHOLDER").DecryptData(salvata))

            Dim r As New cInvioMail With {.ConnectionString = conn}
            Assert.True(r.CaricaDati(), r.ExMessage)
            ' The values are compared as one array, so a failure shows every field at once.
            Assert.Equal({"127.0.0.1", mPort.ToString(), "impianto", "Segreta1"}, {r.ServerSMTP, r.ServerPort.ToString(), r.UserName, r.Password})
            ' Credentials are turned off because the local SMTP server is started without
            ' authentication.
            r.AbilitaCredenziali = False
            Assert.True(r.InviaMailAllarme(False, New SortedList, "Ingresso T1, Allarme HI"), r.ExMessage)
            Assert.Contains("To: turno@example.com", Ricevute().Single())
        Finally
            db.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MailWindowShowsTheStoredServerAndSavesAChangedSubject()
        Dim conn As String = Nothing
        Dim db As StandIn = AvviaDb(conn)
        Try
            Dim m As New cInvioMail With {.ConnectionString = conn, .ServerSMTP = "127.0.0.1", .ServerPort = mPort, .SenderAccount = "impianto@example.com", .Soggetto = "Allarme", .Password = ""}
            m.Inserisci(New cSingleMail With {.ID = 1, .Indirizzo = "turno@example.com", .Nome = "Turno"})
            Assert.True(m.SalvaDati(), m.ExMessage)
            Using f As New fMailConf With {.ConnectionString = conn}
                f.Show()
                ' The window is loaded after Show, and the server field must show the stored host.
                Assert.True(f.CaricaDati())
                Assert.Equal("127.0.0.1", CType(f.Controls.Find("tbSMTP", True)(0), Windows.Forms.TextBox).Text)
                CType(f.Controls.Find("tbSoggetto", True)(0), Windows.Forms.TextBox).Text = "Allarme Impianto Sud"
                CType(f.Controls.Find("tsConfCanali", True)(0), Windows.Forms.ToolStrip).Items("SalvaToolStripButton").PerformClick()
                f.ExitSalva = False
                f.Close() ' without asking to save or apply
            End Using
            Dim r As New cInvioMail With {.ConnectionString = conn}
            Assert.True(r.CaricaDati(), r.ExMessage)
            ' The subject reloads changed, and the port saved earlier is unchanged.
            Assert.Equal({"Allarme Impianto Sud", mPort.ToString()}, {r.Soggetto, r.ServerPort.ToString()})
        Finally
            db.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EditRefusedForNoGroupThenCancelledLeavesTheEntryUnchanged()
        Dim m As New cSingleMail With {.ID = 1, .Indirizzo = "turno@example.com", .Nome = "Turno"}
        Dim msg As New List(Of String)
        ' Groups are enabled but the list holds none, so pressing OK is refused.
        Using dlg As New fMailDlg With {.CustomObj = m, .ListaGruppi = New GestioneUtenti.cListaGruppi With {.AbilitaGruppi = True}}
            ' A timer changes the address and presses OK with no group, closes the message box that
            ' refuses it and keeps its text, then presses Cancel.
            Dim passo As Integer = 0
            Dim t As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ' Looks for the message box by its type name among the open
                                   ' forms.
                                   Dim box As Windows.Forms.Form = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                   If box IsNot Nothing Then
                                       ' Keeps the box's text by joining the texts of all its
                                       ' controls.
                                       msg.Add(String.Join(" ", box.Controls.Cast(Of Windows.Forms.Control)().Select(Function(c) c.Text)))
                                       ' Setting DialogResult closes the modal box and resumes the
                                       ' dialog.
                                       box.DialogResult = Windows.Forms.DialogResult.OK
                                   ElseIf dlg.Visible AndAlso passo = 0 Then
                                       ' passo makes sure the edit and the OK click happen only
                                       ' once.
                                       passo = 1
                                       dlg.Controls.Find("tbMail", True)(0).Text = "notte@example.com"
                                       dlg.Controls.Find("tDescr", True)(0).Text = "Notte"
                                       ' The click is posted rather than made here, so this Tick
                                       ' returns before OK opens its message box and the timer can
                                       ' keep ticking.
                                       dlg.BeginInvoke(Sub() CType(dlg.Controls.Find("OK_Button", True)(0), Windows.Forms.Button).PerformClick())
                                   ElseIf dlg.Visible AndAlso msg.Count > 0 Then
                                       ' The timer stops before Cancel, so no tick runs after the
                                       ' dialog has closed.
                                       t.Stop()
                                       CType(dlg.Controls.Find("Cancel_Button", True)(0), Windows.Forms.Button).PerformClick()
                                   End If
                               End Sub
            t.Start()
            ' MyShowDialog blocks in its modal loop while the timer ticks drive the dialog.
            Assert.Equal(Windows.Forms.DialogResult.Cancel, dlg.MyShowDialog(False))
            t.Stop()
        End Using
        Assert.Single(msg)
        ' Cancel leaves the object as it was, even though its text boxes were edited.
        Assert.Equal({"turno@example.com", "Turno"}, {m.Indirizzo, m.Nome})
    End Sub
End Class
