Imports System.Data.SqlClient
Imports System.IO
Imports ConfigurazioneCanali

' The SQL Server stand-in on a free 127.0.0.1 port, databases installed by ConfigurazioneDB's cInstallDB: input T1
' in ConfCanali and one block of T1 in CEAMTF with the samples 10, 20, 30, 40, 50 one minute apart.
Public Class Db
    Inherits StandIn

    ''' <summary>
    ''' The five samples are stored in order under block 1, with IndiceBlocco running from 1 to 5.
    ''' </summary>
    Public Shared ReadOnly Valori() As Single = {10, 20, 30, 40, 50}
    Public ReadOnly ConnConf, ConnDati As String
    ''' <summary>
    ''' This is today at the current hour minus two, with minutes zeroed: at 14:35 it is 12:00. Just
    ''' after midnight the negative hours reach into the previous day, so at 01:10 it is 23:00 of
    ''' yesterday.
    ''' </summary>
    Public ReadOnly Inizio As Date = Date.Today.AddHours(Now.Hour - 2)

    Public Sub New()
        ' cInstallDB is pointed at CEAMTF to create the databases, and ConnStrDb then gives the
        ' connection strings for the configuration and data databases. A failure throws with
        ' ExMessage, so the test stops at setup.
        Dim inst As New ConfigurazioneDB.cInstallDB With {.ConnectionString = ConnStr("CEAMTF")}
        If Not inst.InstallaDatabase() Then Throw New InvalidOperationException(inst.ExMessage)
        ConnConf = inst.ConnStrDb(ConfigurazioneDB.cInstallDB.DB_CONF)
        ConnDati = inst.ConnStrDb(ConfigurazioneDB.cInstallDB.DB_DATI)
        Dim l As New cListaIngressi With {.ConnectionString = ConnConf}
        l.Inserisci(New cMainIngresso With {.ID = "T1", .Descrizione = "Cella 1", .Abilitato = True, .UM = "C", .Decimali = 2, .TempoCampionamento = 60})
        ' T1 is saved with a 60 s sampling time, which matches the TempoCampionamento of the block
        ' written next.
        If Not l.SalvaDati() Then Throw New InvalidOperationException(l.ExMessage)
        Using c As New SqlConnection(ConnDati)
            c.Open()
            Dim cmd As New SqlCommand("INSERT INTO Blocchi (NumBlocco, IDCanale, TempoInizio, TempoCampionamento, NumMisure, UM) VALUES (1, 'T1', @T, 60, @N, 'C')", c)
            ' Inizio is sent as text in year-day-month order, the order in which
            ' DateLiteralsAreYearDayMonth shows the server reading date literals.
            cmd.Parameters.AddWithValue("@T", Inizio.ToString("yyyy-dd-MM HH:mm:ss"))
            cmd.Parameters.AddWithValue("@N", Valori.Length)
            cmd.ExecuteNonQuery()
            ' IndiceBlocco is i + 1, so the first sample has index 1.
            For i As Integer = 0 To Valori.Length - 1
                cmd = New SqlCommand("INSERT INTO Misure (NumBlocco, IndiceBlocco, Valore) VALUES (1, @I, @V)", c)
                cmd.Parameters.AddWithValue("@I", i + 1)
                cmd.Parameters.AddWithValue("@V", CDbl(Valori(i)))
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

End Class
