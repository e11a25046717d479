Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports Xunit

' Starts the SQL Server stand-in (stubs/SqlServer) on a free port with a temp data folder.
Public Class StandInFixture
    Implements IDisposable

    ''' <summary>
    ''' Started once in the constructor and stopped in Dispose; all tests in SqlServerTests share
    ''' it.
    ''' </summary>
    Private ReadOnly Server As Process
    Private ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "sqlstandin_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DataSource As String

    Public Sub New()
        ' The client asks the SQL Browser on UDP 1434 for an instance's port: answer there when it is free,
        ' else name the port after the instance (".\INSTANCE,port", which the client also accepts).
        Dim browser As Integer = 1434
        ' Binding a UdpClient to loopback 1434 and closing it at once checks whether the port is
        ' free. A SocketException means the port is taken, and browser 0 lets the server pick its
        ' own browser port.
        Try
            Using u As New UdpClient(New IPEndPoint(IPAddress.Loopback, 1434))
            End Using
        Catch ex As SocketException
            browser = 0
        End Try
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "SqlServer", "SqlServer.exe"))
        ' --port 0 lets the server choose its TCP port, which it reports on its first output line.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ --data """ & DataDir & """ --port 0 --browser-port " & browser) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Server = Process.Start(psi)
        Dim line As String = Server.StandardOutput.ReadLine()
        Dim port As String = System.Text.RegularExpressions.Regex.Match(line, "127\.0\.0\.1:(\d+)").Groups(1).Value
        ' For example, port 51000 without the browser gives ".\STANDIN,51000".
        DataSource = If(browser = 0, ".\STANDIN," & port, ".\STANDIN")
    End Sub

    ''' <summary>
    ''' The connection is returned already open, and the caller owns it and must dispose it. Every
    ''' test here wraps it in Using.
    ''' </summary>
    Public Function Open(db As String) As SqlConnection
        Dim c As New SqlConnection("Data Source=" & DataSource & ";Initial Catalog=" & db & ";User ID=test;Password=test")
        c.Open()
        Return c
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit after Kill makes sure the process has ended before its data folder is
        ' deleted.
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
        Directory.Delete(DataDir, True)
    End Sub
End Class

''' <summary>
''' Through IClassFixture, xUnit creates one StandInFixture for every test in this class, passes it
''' to the constructor and disposes it after the last test.
''' </summary>
Public Class SqlServerTests
    Implements IClassFixture(Of StandInFixture)

    Private ReadOnly Fx As StandInFixture

    Public Sub New(fx As StandInFixture)
        Me.Fx = fx
    End Sub

    Private Function Db(ParamArray script() As String) As SqlConnection
        ' Each call uses a new database name, "T" followed by 8 hex digits of a GUID, so the tests
        ' share the server but never each other's tables.
        Dim c As SqlConnection = Fx.Open("T" & Guid.NewGuid().ToString("N").Substring(0, 8))
        For Each s As String In script
            ' Each script runs as its own batch, in the given order, on the connection that is
            ' returned.
            Call New SqlCommand(s, c).ExecuteNonQuery()
        Next
        Return c
    End Function

    ''' <summary>
    ''' ID is an IDENTITY(1,1) primary key, so the first row inserted gets ID 1, which the procedure
    ''' test relies on.
    ''' </summary>
    Private Const Misure As String = "CREATE TABLE [dbo].[Misure]([ID] [int] IDENTITY(1,1) NOT NULL, [Nome] [nvarchar](50) NULL, [Valore] [float] NULL, [Tempo] [datetime] NULL, " &
        "CONSTRAINT [PK_Misure] PRIMARY KEY CLUSTERED ([ID] ASC) ON [PRIMARY]) ON [PRIMARY]"

    <Fact>
    Public Sub StoredProcedureSetsOutputParameterAndReturnValue()
        Using c As SqlConnection = Db(Misure, "CREATE PROCEDURE dbo.INSERT_MISURA @Nome nvarchar(50), @Valore float = NULL, @ID int OUTPUT AS BEGIN SET NOCOUNT ON; " &
                "IF EXISTS (SELECT * FROM Misure WHERE Nome = @Nome) BEGIN UPDATE Misure SET Valore = @Valore WHERE Nome = @Nome SELECT @ID = ID FROM Misure WHERE Nome = @Nome RETURN 1 END " &
                "ELSE BEGIN INSERT INTO dbo.Misure (Nome, Valore, Tempo) VALUES (@Nome, @Valore, GETDATE()) SET @ID = SCOPE_IDENTITY() END RETURN 0 END")
            Dim ids As New List(Of Integer), rets As New List(Of Integer)
            ' "a" is inserted (ID 1, return 0), then "b" (ID 2, return 0). The second "a" takes
            ' the UPDATE branch and gives back ID 1 with RETURN 1.
            For Each nome As String In {"a", "b", "a"}
                Dim cmd As New SqlCommand("INSERT_MISURA", c) With {.CommandType = CommandType.StoredProcedure}
                cmd.Parameters.Add("@Nome", SqlDbType.NVarChar, 50).Value = nome
                cmd.Parameters.Add("@Valore", SqlDbType.Float).Value = 2.5
                cmd.Parameters.Add("@ID", SqlDbType.Int).Direction = ParameterDirection.Output
                ' A ReturnValue parameter receives the procedure's RETURN code. It is not passed
                ' by name, so @RV is just a label.
                cmd.Parameters.Add("@RV", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.ExecuteNonQuery()
                ids.Add(CInt(cmd.Parameters("@ID").Value))
                rets.Add(CInt(cmd.Parameters("@RV").Value))
            Next
            Assert.Equal({1, 2, 1}, ids.ToArray())
            Assert.Equal({0, 0, 1}, rets.ToArray())
            ' Only two rows exist, because the second "a" updated its row instead of inserting a
            ' new one.
            Assert.Equal(2, CInt(New SqlCommand("select count(*) from Misure", c).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesNoRows()
        Using c As SqlConnection = Db(Misure)
            Dim tx As SqlTransaction = c.BeginTransaction()
            ' On a connection with an open transaction, each command must be given that
            ' transaction. The count inside it sees the uncommitted row.
            Dim ins As New SqlCommand("insert into Misure (Nome) values (@N)", c, tx)
            ins.Parameters.AddWithValue("@N", "x")
            Assert.Equal(1, ins.ExecuteNonQuery())
            Assert.Equal(1, CInt(New SqlCommand("select count(*) from Misure", c, tx).ExecuteScalar()))
            tx.Rollback()
            ' After Rollback the same connection, now outside any transaction, counts zero rows.
            Assert.Equal(0, CInt(New SqlCommand("select count(*) from Misure", c).ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub DateLiteralsAreYearDayMonth()
        ' Formatting with "yyyy-dd-MM" gives '2024-15-03 10:20:30'. The first check holds only if
        ' the server reads that literal back as 15 March.
        Dim t As New DateTime(2024, 3, 15, 10, 20, 30)
        Using c As SqlConnection = Db(Misure, "insert into Misure (Nome, Tempo) values ('a', '" & t.ToString("yyyy-dd-MM HH:mm:ss") & "')",
                                     "insert into Misure (Nome, Tempo) values ('b', '2024-01-04 00:00:00')")
            Assert.Equal(t, CDate(New SqlCommand("select Tempo from Misure where Nome='a'", c).ExecuteScalar()))
            ' 1 April is after 15 March: only "b" is later, and ORDER BY follows the dates
            Assert.Equal("b", New SqlCommand("select Nome from Misure where Tempo > ' 2024-16-03 00:00:00'", c).ExecuteScalar())
            ' Ordering puts b (1 April) ahead of a (15 March), so Tempo is compared as a date and
            ' not as text.
            Assert.Equal("b", New SqlCommand("select top 1 Nome from Misure order by Tempo desc", c).ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub TopWithAliasAndDateAdd()
        Using c As SqlConnection = Db(Misure, "insert into Misure (Nome, Valore, Tempo) values ('a', 1, '2024-15-03 10:00:00')",
                                     "insert into Misure (Nome, Valore, Tempo) values ('b', 2, '2024-16-03 10:00:00')",
                                     "insert into Misure (Nome, Valore, Tempo) values ('c', 3, '2024-17-03 10:00:00')")
            ' TOP works with "Alias = expression" columns. Adding Valore*30 seconds gives b
            ' (Valore 2) 10:01:00 and c (Valore 3) 10:01:30, while a is excluded by Tempo >= 16
            ' March.
            Dim cmd As New SqlCommand("select top 2 Dopo = dateadd(second, Valore*30, Tempo), Giorni = DATEDIFF(day, Tempo, @Fine) from dbo.Misure where Tempo >= @Ini order by Tempo", c)
            cmd.Parameters.AddWithValue("@Ini", New DateTime(2024, 3, 16))
            cmd.Parameters.AddWithValue("@Fine", New DateTime(2024, 3, 20))
            Dim dt As New DataTable()
            Call New SqlDataAdapter(cmd).Fill(dt)
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal(New DateTime(2024, 3, 16, 10, 1, 0), dt.Rows(0)("Dopo"))
            Assert.Equal(New DateTime(2024, 3, 17, 10, 1, 30), dt.Rows(1)("Dopo"))
            ' DATEDIFF in days from 17 March to 20 March is 3.
            Assert.Equal(3, dt.Rows(1)("Giorni"))
        End Using
    End Sub

    <Fact>
    Public Sub StdevAndVarAggregates()
        ' Aggregates skip the NULL row, giving a count of 3 and a mean of (2+4+9)/3 = 5. The
        ' sample variance is (9+1+16)/(3-1) = 13, and the standard deviation is its square root.
        Using c As SqlConnection = Db(Misure, "insert into Misure (Valore) values (2)", "insert into Misure (Valore) values (4)", "insert into Misure (Valore) values (9)",
                                     "insert into Misure (Valore) values (NULL)")
            Using r As SqlDataReader = New SqlCommand("select Count=count(Valore), Media=Avg(Valore), DevSt=stdev(Valore), Var=var(Valore) from misure", c).ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal(3, r.GetInt32(0))
                Assert.Equal(5.0, r.GetDouble(1))
                ' Var is read by ordinal and DevSt by name, both compared to 9 decimal places.
                Assert.Equal(13.0, r.GetDouble(3), 9)
                Assert.Equal(Math.Sqrt(13.0), r.GetDouble(r.GetOrdinal("DevSt")), 9)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub VarbinaryRoundTripsABinaryFormatterBlob()
        Using c As SqlConnection = Db("CREATE TABLE Comandi (CM_ID int IDENTITY(1,1) PRIMARY KEY, CM_Args varbinary(max) NULL)")
            ' The 9000-character string makes the blob larger than 8000 bytes, more than a non-max
            ' varbinary column can hold.
            Dim args As New ArrayList From {"ciao", 42, New DateTime(2024, 1, 2), New String("x"c, 9000)}
            Dim ms As New MemoryStream()
            Call New BinaryFormatter().Serialize(ms, args)
            ' The insert and SCOPE_IDENTITY run in one batch. ExecuteScalar returns the new ID as
            ' a numeric value, which CInt converts.
            Dim ins As New SqlCommand("insert into Comandi (CM_Args) values (@A) select SCOPE_IDENTITY()", c)
            ' A size of -1 declares the parameter as varbinary(max).
            ins.Parameters.Add("@A", SqlDbType.VarBinary, -1).Value = ms.ToArray()
            Dim id As Integer = CInt(ins.ExecuteScalar())
            Dim blob As Byte()
            Using r As SqlDataReader = New SqlCommand("SELECT * FROM Comandi where CM_ID=" & id, c).ExecuteReader()
                Assert.True(r.Read())
                blob = CType(r("CM_Args"), Byte())
            End Using
            Dim back = CType(New BinaryFormatter().Deserialize(New MemoryStream(blob)), ArrayList)
            Assert.Equal(args.ToArray(), back.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub UnknownProcedureRaisesSqlException()
        Using c As SqlConnection = Db()
            ' ExecuteNonQuery runs inside the lambda so that Assert.Throws can catch the exception
            ' it raises.
            Dim ex = Assert.Throws(Of SqlException)(Sub() Call New SqlCommand("NO_SUCH_PROC", c) With {.CommandType = CommandType.StoredProcedure}.ExecuteNonQuery())
            ' The test expects error number 2812 for the procedure that does not exist.
            Assert.Equal(2812, ex.Number)
        End Using
    End Sub
End Class
