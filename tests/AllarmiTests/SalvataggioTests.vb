Imports ConfigurazioneCanali
Imports SalvataggioDati
Imports StruttureDati.Datalogger
Imports Xunit

''' <summary>
''' Each test gets its own freshly installed Db.
''' </summary>
Public Class SalvataggioTests
    Implements IDisposable

    Private ReadOnly mDb As New Db

    Private Function Salva() As cSalvataggio
        ' Samples go to Dati. The configuration read by CaricaDati, and ValoriAttuali, go through
        ' Conf.
        Dim s As New cSalvataggio With {.ConnectionString = mDb.Dati, .ConnectionStringConf = mDb.Conf}
        Assert.True(s.CaricaDati(), s.ExMessage)
        Return s
    End Function

    ''' <summary>The samples as the history chart reads them (CtlGrafico), by block.</summary>
    Private Function Campioni() As DataTable
        ' Tempo is the block start plus (IndiceBlocco-1) sampling periods. For example, the second
        ' sample of a block with period 60 falls 60 s after TempoInizio.
        Return mDb.Esegui(mDb.Dati, "select Blocchi.NumBlocco, Tempo = dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio), Valore from Blocchi inner join Misure on IDCanale=@p0 and Blocchi.NumBlocco=Misure.NumBlocco order by Tempo", "T1")
    End Function

    <Fact>
    Public Sub ValoriSalvati_SiRileggonoComeBlocco()
        ' An input with no alarm and the sampling time of 60 set by Ingresso.
        mDb.Ingresso("T1", cIngresso.TIPO_INGRESSO.ANALOGICO, 0, 0, 0, 0, 0)
        Dim s As cSalvataggio = Salva()
        Dim t0 As New Date(2026, 12, 15, 10, 0, 0)
        ' Readings arrive at 0, 30 and 61 s. The asserts expect two samples, at t0 and t0+60, with
        ' the last value 2.5 stored at the 60 s slot.
        For Each p As KeyValuePair(Of Integer, Single) In {New KeyValuePair(Of Integer, Single)(0, 1.5F), New KeyValuePair(Of Integer, Single)(30, 9), New KeyValuePair(Of Integer, Single)(61, 2.5F)}
            Assert.True(s.AggiornaAnalogico("T1", p.Value, 0, t0.AddSeconds(p.Key)))
            Assert.True(s.SalvaDati(), s.ExMessage)
        Next
        Dim t As DataTable = Campioni()
        Assert.Equal(2, t.Rows.Count)
        Assert.Equal(t0, CDate(t.Rows(0)("Tempo")))
        Assert.Equal(t0.AddSeconds(60), CDate(t.Rows(1)("Tempo")))
        Assert.Equal(2.5, CDbl(t.Rows(1)("Valore")))
        ' ValoriAttuali holds the latest reading, 2.5.
        Assert.Equal(2.5, CDbl(mDb.Esegui(mDb.Conf, "SELECT VA_Valore FROM ValoriAttuali WHERE VA_ID='T1'").Rows(0)(0)))
        ' A communication error breaks the block: the next good reading starts another.
        Assert.True(s.AggiornaAnalogico("T1", 2.5F, -3, t0.AddSeconds(120)))
        Assert.True(s.SalvaDati())
        Assert.True(s.AggiornaAnalogico("T1", 4, 0, t0.AddSeconds(180)))
        Assert.True(s.SalvaDati())
        t = Campioni()
        ' Two rows come from the first block and one from the block that starts after the error.
        Assert.Equal(3, t.Rows.Count)
        Assert.NotEqual(t.Rows(1)("NumBlocco"), t.Rows(2)("NumBlocco"))
    End Sub

    <Fact>
    Public Sub BloccoDelDatalogger_DiventaUnBlocco()
        mDb.Ingresso("T1", cIngresso.TIPO_INGRESSO.ANALOGICO, 0, 0, 0, 0, 0, True)
        Dim s As cSalvataggio = Salva()
        Dim t0 As New Date(2026, 12, 15, 10, 0, 0)
        ' The block starts at t0. Its entries are at 0, 600 and 1200 s with values 20, 21 and 22.
        Dim b As New DLBlock(t0, 600)
        For i As Integer = 0 To 2
            b.Enqueue(New DLEntry(t0.AddSeconds(600 * i), 20 + i))
        Next
        Assert.True(s.AggiornaBatch("T1", New List(Of DLBlock) From {b}, 0))
        ' AggiornaBatch is expected to leave the three entries in the block.
        Assert.Equal(3, b.Count)
        Assert.True(s.SalvaDati(), s.ExMessage)
        Dim t As DataTable = Campioni()
        Assert.Equal(3, t.Rows.Count)
        ' The third sample lands at t0+1200 with value 22.
        Assert.Equal(t0.AddSeconds(1200), CDate(t.Rows(2)("Tempo")))
        Assert.Equal(22.0, CDbl(t.Rows(2)("Valore")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mDb.Dispose()
    End Sub
End Class
