Imports System.Data.SqlClient
Imports ConfigurazioneDB
Imports Xunit

Public Class InstallDBTests
    Implements IDisposable

    Private ReadOnly mSrv As New StandIn

    ''' <summary>
    ''' Installs through cInstallDB and fails the test with ExMessage if the install does not
    ''' succeed.
    ''' </summary>
    Private Function Installa() As cInstallDB
        Dim i As New cInstallDB
        i.ConnectionString = mSrv.ConnStr("CEAMTF")
        Assert.True(i.InstallaDatabase(), i.ExMessage)
        Return i
    End Function

    ''' <summary>
    ''' Opens a new connection to the named database for each call and returns the first column of
    ''' the first row.
    ''' </summary>
    Private Function Scalare(ByVal Db As String, ByVal Sql As String) As Object
        Using cnn As New SqlConnection(mSrv.ConnStr(Db))
            cnn.Open()
            Return New SqlCommand(Sql, cnn).ExecuteScalar
        End Using
    End Function

    ''' <summary>The install time as MainForm.ControllaProva reads it.</summary>
    Private Function InstallTime() As Date
        ' LeggiProprieta is expected to return 0 on success. The stored text is decrypted, parsed
        ' as a Long and turned back into a Date with Date.FromBinary.
        Dim g As New ClassiGen.cGen
        Dim v As String = ""
        g.ConnectionString = mSrv.ConnStr("CEAMTF_CONFIG")
        Assert.Equal(0, g.LeggiProprieta("Install", v))
        Return Date.FromBinary(CLng(New ClassiBase.cCrypto("elfo").DecryptData(v)))
    End Function

    <Fact>
    Public Sub InstallaDatabase_CreaEntrambiConTabelleEProcedure()
        ' The window runs from one second before the install to one second after it, to allow for
        ' clock resolution.
        Dim prima As Date = Now.AddSeconds(-1)
        Installa()
        Assert.Equal(1, CInt(Scalare("master", "SELECT COUNT(*) FROM sys.databases WHERE name = 'CEAMTF_CONFIG'")))
        Assert.Equal(1, CInt(Scalare("CEAMTF", "SELECT COUNT(*) FROM sys.tables WHERE name = 'Misure'")))
        Assert.Equal(1, CInt(Scalare("CEAMTF_CONFIG", "SELECT COUNT(*) FROM sys.procedures WHERE name = 'INSERT_STORICOALLARMI'")))
        Dim t As Date = InstallTime()
        Assert.InRange(t, prima, Now.AddSeconds(1))
    End Sub

    <Fact>
    Public Sub InstallaDatabase_NonRiscriveIlTempoDiInstallazione()
        Installa()
        Dim t As Date = InstallTime()
        ' Sleeping over a second means a rewritten install time would differ, so equality shows
        ' the second install kept the first value.
        Threading.Thread.Sleep(1100)
        Installa()
        Assert.Equal(t, InstallTime())
    End Sub

    <Fact>
    Public Sub AllarmeAccettatoEFinito_PassaAlloStorico()
        Installa()
        Using cnn As New SqlConnection(mSrv.ConnStr("CEAMTF_CONFIG"))
            cnn.Open()
            ' INSERT_ALLARMIATTIVI returns the new alarm number through @NumAll, and that number
            ' is passed to INSERT_STORICOALLARMI as @IDAllarme.
            Dim c As New SqlCommand("INSERT_ALLARMIATTIVI", cnn) With {.CommandType = CommandType.StoredProcedure}
            c.Parameters.AddWithValue("@DataOra", "2026-15-12 10:00:00")
            c.Parameters.AddWithValue("@IDIngresso", "T1")
            c.Parameters.AddWithValue("@TipoAll", "H")
            c.Parameters.AddWithValue("@Codice", 0)
            c.Parameters.AddWithValue("@Descr", "")
            c.Parameters.Add("@NumAll", SqlDbType.Int).Direction = ParameterDirection.Output
            c.ExecuteNonQuery()
            Dim num As Integer = CInt(c.Parameters("@NumAll").Value)
            c = New SqlCommand("INSERT_STORICOALLARMI", cnn) With {.CommandType = CommandType.StoredProcedure}
            c.Parameters.AddWithValue("@DataOra", "2026-15-12 10:05:00")
            c.Parameters.AddWithValue("@IDAllarme", num)
            c.Parameters.AddWithValue("@Utente", 0)
            c.Parameters.AddWithValue("@Note", "ok")
            c.ExecuteNonQuery()
        End Using
        ' The join with Utenti returns a row only if a user with US_ID 0 exists after the install,
        ' since 0 was passed as @Utente.
        Assert.Equal(0, CInt(Scalare("CEAMTF_CONFIG", "SELECT COUNT(*) FROM AllarmiAttivi")))
        Assert.Equal(New Date(2026, 12, 15, 10, 5, 0), CDate(Scalare("CEAMTF_CONFIG", "SELECT SA_DataOraAcc FROM StoricoAllarmi inner join Utenti on SA_Utente=US_ID")))
    End Sub

    <Fact>
    Public Sub CreaArchivio_SpostaIDatiEDAppareNellElenco()
        Dim i As cInstallDB = Installa()
        Using cnn As New SqlConnection(mSrv.ConnStr("CEAMTF"))
            cnn.Open()
            ' INSERT_MISURE is given block number 1 directly instead of the @NumBlocco output, so
            ' this relies on the first block in a fresh database being number 1.
            Dim c As New SqlCommand("INSERT_BLOCCHI", cnn) With {.CommandType = CommandType.StoredProcedure}
            c.Parameters.AddWithValue("@IDCanale", "T1")
            c.Parameters.AddWithValue("@TempoInizio", "2026-15-12 10:00:00")
            c.Parameters.AddWithValue("@TempoCampionamento", 5)
            c.Parameters.Add("@NumBlocco", SqlDbType.Int).Direction = ParameterDirection.Output
            c.ExecuteNonQuery()
            c = New SqlCommand("INSERT_MISURE", cnn) With {.CommandType = CommandType.StoredProcedure}
            c.Parameters.AddWithValue("@NumBlocco", 1)
            c.Parameters.AddWithValue("@IndiceBlocco", 1)
            c.Parameters.AddWithValue("@Valore", 21.5)
            c.ExecuteNonQuery()
        End Using
        ' The archive name must be CEAMTF_ followed by twelve digits. After archiving, Misure in
        ' CEAMTF is empty and the archive holds the 21.5 reading for T1.
        Dim nome As String = i.CreaArchivio()
        Assert.Matches("^CEAMTF_\d{12}$", nome)
        Assert.True(i.SerHistDB(), i.ExMessage)
        Assert.Equal(New String() {nome}, i.HistoricalDb.ToArray)
        Assert.Equal(0, CInt(Scalare("CEAMTF", "SELECT COUNT(*) FROM Misure")))
        Assert.Equal(21.5, CDbl(Scalare(nome, "SELECT Valore FROM Misure inner join Blocchi on Misure.NumBlocco=Blocchi.NumBlocco and IDCanale='T1'")))
    End Sub

    <Fact>
    Public Sub DimensioneDatabase_ZeroSeManca()
        ' A database that does not exist reports size 0, which is different from the -1 used for a
        ' connection failure.
        Dim d As New cConfigDB
        d.ConnectionString = mSrv.ConnStr("CEAMTF")
        Assert.Equal(0L, d.DimensioneDatabase("CEAMTF"))
        Installa()
        Assert.True(d.DimensioneDatabase("CEAMTF_CONFIG") > 0, d.ExMessage)
    End Sub

    <Fact>
    Public Sub DimensioneDatabase_ErroreSenzaServer()
        Dim d As New cConfigDB
        ' No server answers on port 1, so the 2-second connect timeout gives -1 and a non-empty
        ' ExMessage.
        d.ConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=CEAMTF;User ID=a;Password=b;Connect Timeout=2"
        Assert.Equal(-1L, d.DimensioneDatabase("CEAMTF"))
        Assert.NotEqual("", d.ExMessage)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mSrv.Dispose()
    End Sub
End Class
