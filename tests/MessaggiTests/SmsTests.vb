Imports System.IO
Imports InvioSms
Imports Xunit

' SMS through the GSM modem stand-in (stubs/GsmModem) on a pseudo-terminal named like a serial port.
Public Class SmsTests
    Implements IDisposable

    ''' <summary>
    ''' The device name includes the process id, so two test processes never share it; Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly mPorta As String = "/dev/ttyUSBgsm" & Process.GetCurrentProcess().Id
    Private ReadOnly mRecord As String = Path.Combine(Path.GetTempPath(), "sms-" & Guid.NewGuid().ToString("N") & ".jsonl")
    Private ReadOnly mModem As Process

    Public Sub New()
        ' Port 0 makes Avvia wait for the modem script's first output line before the test sends
        ' anything.
        mModem = Avvia("gsm_modem.py", 0, mPorta, mRecord)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(mModem)
        ' The device name is removed after the modem has stopped.
        File.Delete(mPorta)
    End Sub

    Private Function Sms(ByVal ParamArray numeri() As cSingleSms) As cSms
        ' The subject holds %i and %a; the first test replaces them itself before sending.
        Dim s As New cSms With {.Porta = mPorta, .BaudRate = 9600, .Timeout = 5000, .Soggetto = "Impianto Nord: Ingresso %i, Allarme %a"}
        For Each n In numeri
            s.Inserisci(n)
        Next
        Return s
    End Function

    Private Function Ricevuti() As String()
        Return If(File.Exists(mRecord), File.ReadAllLines(mRecord), New String() {})
    End Function

    <Fact>
    Public Sub AlarmSmsReachesTheModemWithTextAndNumber()
        Dim s As cSms = Sms(New cSingleSms With {.ID = 1, .Numero = "+393331112222", .Nome = "Turno"})
        Assert.True(s.InviaSmsAllarme(False, New SortedList, s.Soggetto.Replace("%i", "T1").Replace("%a", "HI")), s.ExMessage)
        ' One record line per SMS, with the number and the text as sent.
        Assert.Equal({"{""number"": ""+393331112222"", ""text"": ""Impianto Nord: Ingresso T1, Allarme HI""}"}, Ricevuti())
    End Sub

    <Fact>
    Public Sub WithScheduleOnlyTheNumberOnCallNowGetsTheSms()
        Dim ora As Date = Now
        Dim diTurno As New cSingleSms With {.ID = 1, .Numero = "+391111"}
        Dim fuoriTurno As New cSingleSms With {.ID = 2, .Numero = "+392222"}
        ' The second number is on duty every hour except the current one, and the first only in
        ' the current hour; DayOfWeek gives 0 to 6.
        For g As Integer = 0 To 6
            For h As Integer = 0 To 23
                fuoriTurno.Orario.GiornoOra(g, h) = Not (g = ora.DayOfWeek AndAlso h = ora.Hour)
            Next
        Next
        diTurno.Orario.GiornoOra(ora.DayOfWeek, ora.Hour) = True
        Dim s As cSms = Sms(diTurno, fuoriTurno)
        ' With the schedule on, only the number on duty now may receive the SMS.
        s.AbilitaOrario = True
        Assert.True(s.InviaSmsAllarme(False, New SortedList, "Allarme"), s.ExMessage)
        Assert.Equal({"{""number"": ""+391111"", ""text"": ""Allarme""}"}, Ricevuti())
    End Sub

    <Fact>
    Public Sub MissingPortFailsWithItsMessage()
        Dim s As cSms = Sms(New cSingleSms With {.ID = 1, .Numero = "+393331112222"})
        ' No device exists at this path.
        s.Porta = "/dev/ttyUSBnessuno"
        Assert.False(s.InviaSmsAllarme(False, New SortedList, "Allarme"))
        Assert.Equal("Porta seriale non presente.", s.ExMessage)
        ' Nothing reached the modem.
        Assert.Empty(Ricevuti())
    End Sub

    <Fact>
    Public Sub SmsWindowShowsTheStoredPortAndSavesAChangedText()
        Dim conn As String = Nothing
        Dim db As StandIn = AvviaDb(conn)
        Try
            Dim conf As cSms = Sms(New cSingleSms With {.ID = 1, .Numero = "+393331112222", .Nome = "Turno"})
            conf.ConnectionString = conn
            Assert.True(conf.SalvaDati(), conf.ExMessage)
            Using f As New fGestSms With {.ConnectionString = conn}
                f.Show()
                Assert.True(f.CaricaDati())
                Assert.Equal(mPorta, CType(f.Controls.Find("cbPorta", True)(0), Windows.Forms.ComboBox).Text)
                CType(f.Controls.Find("tbSoggetto", True)(0), Windows.Forms.TextBox).Text = "Impianto Sud"
                CType(f.Controls.Find("tsConfCanali", True)(0), Windows.Forms.ToolStrip).Items("SalvaToolStripButton").PerformClick()
                f.ExitSalva = False
                f.Close() ' without asking to save or apply
            End Using
            Dim r As New cSms With {.ConnectionString = conn}
            Assert.True(r.CaricaDati(), r.ExMessage)
            ' Tipi is keyed by phone number, so its first key is the saved recipient's number.
            Assert.Equal({"Impianto Sud", mPorta, "+393331112222"}, {r.Soggetto, r.Porta, r.Tipi.Keys(0).ToString()})
        Finally
            db.Dispose()
        End Try
    End Sub
End Class
