Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports ModuloGestioneComandi
Imports Xunit

''' <summary>
''' xUnit creates a new instance of this class for each test and calls Dispose after it, so every
''' test that calls Avvia gets its own server process and data folder.
''' </summary>
Public Class ComandiTests
    Implements IDisposable

    ''' <summary>
    ''' Set only by Avvia, so it stays Nothing in a test that never calls it; Dispose checks for
    ''' that.
    ''' </summary>
    Private mServer As StandIn

    ' The stand-in with the configuration schema, where Comandi and its procedures stand.
    Private Function Avvia() As String
        mServer = New StandIn
        mServer.CaricaSchema()
        Return mServer.ConnStr()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If mServer IsNot Nothing Then mServer.Dispose()
    End Sub

    <Fact>
    Public Sub ACommandInsertedAsTheWebDoesIsPickedUpOnceAndItsResultReadBack()
        Dim cs As String = Avvia()
        Dim web As New cComandi With {.ConnectionString = cs}
        Dim desktop As New cComandi With {.ConnectionString = cs}
        ' The arguments mix a string, an integer, a date and an empty string. The later
        ' Assert.Equal on Args compares them element by element, so the stored arguments must come
        ' back with the same values and types.
        Dim args() As Object = {"ING01", "H", 7, New Date(2024, 3, 5, 10, 0, 0), ""}

        Dim id As Long = web.InserisciComando(cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, args)
        Assert.True(id > 0, web.ExMessage)
        ' A freshly inserted command reads 1. This is the same CM_Risultato value that the next
        ' test writes by hand for a pending row.
        Assert.Equal(1, web.ControllaComando(id))

        ' Two cComandi share one connection string. web inserts the command and desktop picks it
        ' up, so the handover goes through the database and not through shared objects. A return
        ' of 1 means a command was found and placed in ComandoAct.
        Assert.Equal(1, desktop.ComandoDaEseguire())
        Dim c As cComando = desktop.ComandoAct
        Assert.Equal(id, c.ID)
        Assert.Equal(cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, c.Comando)
        Assert.Equal(args, c.Args)
        ' Tempo is taken at insertion, so the check allows a minute of slack instead of an exact
        ' time.
        Assert.True(Math.Abs((Now - c.Tempo).TotalMinutes) < 1)

        ' Writing -1 as the result closes the command. web then reads -1 back, and desktop finds
        ' nothing left to run (0).
        Assert.True(desktop.AggiornaComando(c.ID, -1), desktop.ExMessage)
        Assert.Equal(-1, web.ControllaComando(id))
        Assert.Equal(0, desktop.ComandoDaEseguire())
        ' An ID with no row gives -5, which is distinct from the -3 returned when the database
        ' cannot be reached.
        Assert.Equal(-5, web.ControllaComando(id + 1))
    End Sub

    <Fact>
    Public Sub OnlyPendingCommandsOfTheLastFiveMinutesArePickedOldestFirst()
        Dim cs As String = Avvia()
        Dim web As New cComandi With {.ConnectionString = cs}
        ' This row is written directly, dated six minutes back with result 1. It is pending but
        ' older than the five minutes the test name sets, so it must never be picked.
        Using cn As New SqlClient.SqlConnection(cs)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO Comandi (CM_Tempo, CM_Comando, CM_Args, CM_Risultato) VALUES (@T, 3, @A, 1)", cn)
            cmd.Parameters.AddWithValue("@T", Now.AddMinutes(-6))
            cmd.Parameters.AddWithValue("@A", ClassiBase.GlobalFunctions.Serialize(New Object() {"old"}))
            cmd.ExecuteNonQuery()
        End Using
        Dim primo As Long = web.InserisciComando(cComando.TIPO_COMANDO.TC_CAMBIA_STATO, New Object() {0, "ING01"})
        Dim secondo As Long = web.InserisciComando(cComando.TIPO_COMANDO.TC_REGISTRA_INTERVENTO, New Object() {"x"})

        ' Each call picks the oldest pending command. Updating its result to 0 or 2 takes it out
        ' of the queue, so the picks are primo, then secondo, then none.
        Assert.Equal(1, web.ComandoDaEseguire())
        Assert.Equal(primo, web.ComandoAct.ID)
        web.AggiornaComando(primo, 0)
        Assert.Equal(1, web.ComandoDaEseguire())
        Assert.Equal(secondo, web.ComandoAct.ID)
        web.AggiornaComando(secondo, 2)
        Assert.Equal(0, web.ComandoDaEseguire())
        ' When nothing is left to run, ComandoAct still holds the last command picked.
        Assert.Equal(secondo, web.ComandoAct.ID)
    End Sub

    <Fact>
    Public Sub WithoutTheDatabaseEachCallReportsItsOwnConnectionFailureCode()
        ' A port nobody listens on: the connection is refused.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        ' Binding to port 0 lets the system choose a free port. Reading the port and then stopping
        ' the listener leaves a number to connect to.
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' Connect Timeout=1 keeps each failed call short, and Pooling=false makes every call try a
        ' fresh connection.
        Dim c As New cComandi With {.ConnectionString = "Data Source=127.0.0.1," & port & ";Initial Catalog=Conf;User ID=sa;Password=x;Connect Timeout=1;Pooling=false"}
        ' Each method signals failure in its own way: -2 from InserisciComando, -1 from
        ' ComandoDaEseguire, -3 from ControllaComando and False from AggiornaComando, with the
        ' error text left in ExMessage.
        Assert.Equal(-2L, c.InserisciComando(cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, New Object() {"1"}))
        Assert.Equal(-1, c.ComandoDaEseguire())
        Assert.Equal(-3, c.ControllaComando(1))
        Assert.False(c.AggiornaComando(1, 0))
        Assert.False(String.IsNullOrEmpty(c.ExMessage))
    End Sub
End Class
