Imports System.IO
Imports ClassiGen
Imports InvioSms
Imports InvioStato
Imports Xunit

' Status sending (InvioStato) with its settings and the SMS configuration in the SQL Server stand-in, the SMS
' going to the GSM modem stand-in named by the ComSms setting.
Public Class StatoTests
    Implements IDisposable

    ''' <summary>
    ''' The trailing "s" keeps this device name apart from the one SmsTests uses in the same
    ''' process.
    ''' </summary>
    Private ReadOnly mPorta As String = "/dev/ttyUSBgsm" & Process.GetCurrentProcess().Id & "s"
    Private ReadOnly mRecord As String = Path.Combine(Path.GetTempPath(), "sms-" & Guid.NewGuid().ToString("N") & ".jsonl")
    Private ReadOnly mModem As Process
    Private ReadOnly mDb As StandIn
    Private ReadOnly mConn As String

    Public Sub New()
        ' Every test gets its own database and modem, because xUnit creates a new instance for
        ' each test.
        mDb = AvviaDb(mConn)
        mModem = Avvia("gsm_modem.py", 0, mPorta, mRecord)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(mModem)
        File.Delete(mPorta)
        mDb.Dispose()
    End Sub

    ''' <summary>
    ''' Takes name/value pairs; an odd count makes nomeValore(i + 1) go out of range.
    ''' </summary>
    Private Sub Scrivi(ByVal ParamArray nomeValore() As String)
        Dim gen As New cGen With {.ConnectionString = mConn}
        For i As Integer = 0 To nomeValore.Length - 1 Step 2
            Assert.True(gen.ScriviProprieta(nomeValore(i), nomeValore(i + 1)), gen.ExMessage)
        Next
    End Sub

    <Fact>
    Public Sub PeriodicStatusSmsGoesOutWhenDueAndIsNotDueAgainAfterwards()
        Dim conf As New cSms With {.ConnectionString = mConn, .Porta = mPorta, .BaudRate = 9600, .Timeout = 5000, .Soggetto = "Allarme"}
        conf.Inserisci(New cSingleSms With {.ID = 1, .Numero = "+393331112222", .Nome = "Turno"})
        Assert.True(conf.SalvaDati(), conf.ExMessage)
        ' Times are stored as ToBinary strings; a last send 3 hours ago is beyond the interval of
        ' 2, so the status is due.
        Scrivi("AbInvioStato", "True", "InvioSmsStato", "True", "StatoPeriodo", "True", "StatoIntervallo", "2",
               "StatoUltimoInvio", Now.AddHours(-3).ToBinary().ToString())

        Dim stato As New cGestioneInvioStato With {.ConnectionString = mConn}
        Dim sms As New cSms With {.ConnectionString = mConn}
        Assert.True(stato.CaricaDati(), stato.ExMessage)
        Assert.True(sms.CaricaDati(), sms.ExMessage)
        Assert.True(stato.Scaduto())
        ' The expected text is the heading, a space, then each line followed by a space.
        Assert.True(sms.InviaSmsStato(False, {New SortedList}, {"T1: 4.5 C"}, "Stato Impianto"), sms.ExMessage)
        ' Stores the send time, so a reload shows the status is no longer due.
        Assert.True(stato.AggiornaUltimoInvio(), stato.ExMessage)

        Assert.Equal({"{""number"": ""+393331112222"", ""text"": ""Stato Impianto T1: 4.5 C ""}"}, File.ReadAllLines(mRecord))
        Dim riletto As New cGestioneInvioStato With {.ConnectionString = mConn}
        Assert.True(riletto.CaricaDati(), riletto.ExMessage)
        Assert.False(riletto.Scaduto())
    End Sub

    <Fact>
    Public Sub StatusIsNotDueWhenSendingIsOff()
        ' The interval has long passed, but with sending off the status is still not due.
        Scrivi("AbInvioStato", "False", "StatoPeriodo", "True", "StatoIntervallo", "1", "StatoUltimoInvio", Now.AddDays(-1).ToBinary().ToString())
        Dim stato As New cGestioneInvioStato With {.ConnectionString = mConn}
        Assert.True(stato.CaricaDati(), stato.ExMessage)
        Assert.False(stato.Scaduto())
    End Sub
    <Fact>
    Public Sub DailyStatusIsDueOnceItsHourHasPassedSinceTheLastSend()
        ' The daily time is today's midnight and the last send was an hour before it, so that time
        ' has passed since the last send.
        Scrivi("AbInvioStato", "True", "StatoPeriodo", "False", "StatoOra", Today.ToBinary().ToString(), "StatoUltimoInvio", Today.AddHours(-1).ToBinary().ToString())
        Dim stato As New cGestioneInvioStato With {.ConnectionString = mConn}
        Assert.True(stato.CaricaDati(), stato.ExMessage)
        Assert.True(stato.Scaduto())
        ' After the send time is updated, the status is not due again until the daily time comes
        ' round once more.
        stato.AggiornaUltimoInvio()
        Assert.False(stato.Scaduto())
    End Sub

    <Fact>
    Public Sub StatusWindowShowsTheStoredSettingsAndSavesTheChangedOnes()
        Scrivi("AbInvioStato", "True", "StatoPeriodo", "True", "StatoIntervallo", "2")
        Using f As New fStatoSistema With {.ConnectionString = mConn}
            f.Show()
            f.CaricaDati()
            Dim nud = CType(f.Controls.Find("nudIntervallo", True)(0), Windows.Forms.NumericUpDown)
            Assert.True(CType(f.Controls.Find("cbAttiva", True)(0), Windows.Forms.CheckBox).Checked)
            Assert.Equal(2D, nud.Value)
            ' Pressing OK must save the new interval of 6 and mark the window as changed.
            nud.Value = 6
            CType(f.Controls.Find("OK_Button", True)(0), Windows.Forms.Button).PerformClick()
            Assert.True(f.Modificato)
        End Using
        Dim stato As New cGestioneInvioStato With {.ConnectionString = mConn}
        Assert.True(stato.CaricaDati(), stato.ExMessage)
        Assert.Equal(6, stato.Intervallo)
    End Sub
End Class
