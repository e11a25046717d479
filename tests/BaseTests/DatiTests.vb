Imports ClassiGen
Imports GestioneUtenti
Imports Xunit

''' <summary>
''' Sharing the xUnit collection with InstallerTests keeps these tests from running in parallel with
''' it.
''' </summary>
<Collection("Ambiente")>
Public Class DatiTests
    Implements IClassFixture(Of DbFixture)

    Private ReadOnly Db As DbFixture

    ''' <summary>
    ''' IClassFixture builds one DbFixture for the whole class, so all its tests share one database.
    ''' </summary>
    Public Sub New(ByVal db As DbFixture)
        Me.Db = db
    End Sub

    <Fact>
    Public Sub PropertyIsStoredReplacedAndReadBack()
        Dim gen As New cGen
        gen.ConnectionString = Db.ConnStr
        Assert.True(gen.ScriviProprieta("TempoLogout", "15"), gen.ExMessage)
        ' The second write replaces the first, so the read gets 30 and returns 0 for a name that
        ' is found.
        Assert.True(gen.ScriviProprieta("TempoLogout", "30"), gen.ExMessage)
        Dim v As String = ""
        Assert.Equal(0, gen.LeggiProprieta("TempoLogout", v))
        Assert.Equal("30", v)
    End Sub

    <Fact>
    Public Sub MissingPropertyLeavesTheValueAndUnreachableDatabaseFails()
        Dim gen As New cGen
        gen.ConnectionString = Db.ConnStr
        Dim v As String = "prima"
        ' A missing name returns 1 and leaves v as it was.
        Assert.Equal(1, gen.LeggiProprieta("NonScritta", v))
        Assert.Equal("prima", v)
        ' Port 1 with a 2-second timeout makes the connection fail fast; a negative return and a
        ' message must follow.
        gen.ConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=CEAMTF_CONFIG;User ID=x;Password=x;Connect Timeout=2"
        Assert.True(gen.LeggiProprieta("TempoLogout", v) < 0)
        Assert.NotEmpty(gen.ExMessage)
    End Sub

    <Fact>
    Public Sub LogMessageIsStoredWithItsTime()
        Dim prima As Date = Now.AddSeconds(-1)
        Assert.True(New cLog(Db.ConnStr).ScriviMessaggio("Web login: Mario"))
        ' The bound drops prima's milliseconds, e.g. 10:00:04.730 becomes 10:00:04.000, so a time
        ' stored to the whole second still passes.
        Assert.True(CDate(Db.Valore("SELECT LG_Tempo FROM Log WHERE LG_Msg = 'Web login: Mario'")) >= prima.AddMilliseconds(-prima.Millisecond))
    End Sub

    <Fact>
    Public Sub LogWindowListsTheMessagesOfItsRange()
        Assert.True(New cLog(Db.ConnStr).ScriviMessaggio("Avvio programma"))
        Threading.Thread.Sleep(1100) ' the window's range ends at the current whole second
        Using f As New fLog(Db.ConnStr)
            ' Showing the form fills dgwLog; cell 1 of each row holds the message text.
            f.Show()
            Dim g = CType(f.Controls.Find("dgwLog", True)(0), Windows.Forms.DataGridView)
            Assert.Contains(g.Rows.Cast(Of Windows.Forms.DataGridViewRow), Function(r) CStr(r.Cells(1).Value) = "Avvio programma")
        End Using
    End Sub

    Private Function Gruppo(ByVal id As Short, ByVal nome As String) As cGruppo
        Dim g As New cGruppo
        g.ID = id : g.Nome = nome : g.Attivo = True
        Return g
    End Function

    <Fact>
    Public Sub GroupsSaveAndLoadBackAndAFailedSaveChangesNothing()
        Dim lista As New cListaGruppi
        lista.ConnectionString = Db.ConnStr
        lista.Inserisci(Gruppo(1, "VisAdmin"))
        lista.Inserisci(Gruppo(2, "Everyone"))
        lista.Inserisci(Gruppo(3, "Turno notte"))
        Assert.True(lista.SalvaDati(), lista.ExMessage)

        Dim letta As New cListaGruppi
        letta.ConnectionString = Db.ConnStr
        Assert.True(letta.CaricaDati(), letta.ExMessage)
        ' Keys come back in name order, not in the ID order they were inserted in.
        Assert.Equal({"Everyone", "Turno notte", "VisAdmin"}, letta.Tipi.Keys.Cast(Of String).ToArray())
        Assert.Equal(3S, letta.GruppoObjFromID(3).ID)

        ' a repeated ID breaks the key of Gruppi on the second insert: the delete is undone too
        Dim errata As New cListaGruppi
        errata.ConnectionString = Db.ConnStr
        errata.Inserisci(Gruppo(5, "A"))
        errata.Inserisci(Gruppo(5, "B"))
        Assert.False(errata.SalvaDati())
        Assert.NotEmpty(errata.ExMessage)
        ' Count 3 relies on no other test in this class writing to Gruppi.
        Assert.Equal(3, CInt(Db.Valore("SELECT COUNT(*) FROM Gruppi")))
    End Sub
End Class
