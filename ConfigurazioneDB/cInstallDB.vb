Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' Installs the program's databases from the schema scripts in this assembly (CEAMTF_CONFIG.sql,
''' CEAMTF.sql) and lists / creates the historical archives of CEAMTF, named CEAMTF_yyMMddHHmmss
''' (the history windows read the archive's time back from characters 7-18 of the name).
''' The server is the one of ConnectionString; DataSource replaces "sqlexpress" in it, as the
''' program does with its own connection strings.
''' </summary>
Public Class cInstallDB
    Public Const DB_DATI As String = "CEAMTF"
    Public Const DB_CONF As String = "CEAMTF_CONFIG"
    Private Const CONN_DEFAULT As String = "Data Source=.\sqlexpress;Initial Catalog=CEAMTF;User ID=<db_user>;Password=<db_password>"

    Private mConnStr As String = CONN_DEFAULT
    Private mDataSource As String = "sqlexpress"
    Private mPercorsoFile As String = ""
    Private mHistoricalDb As New List(Of String)
    Private mExMessage As String = ""

    Public Property DataSource() As String
        Get
            Return mDataSource
        End Get
        Set(ByVal value As String)
            mDataSource = value
            mConnStr = CONN_DEFAULT.Replace("sqlexpress", value)
        End Set
    End Property

    ''' <summary>Connection string of the data database CEAMTF (the others swap its name).</summary>
    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal value As String)
            mConnStr = value
        End Set
    End Property

    ''' <summary>Folder for the files of the databases created here; empty leaves it to the server.</summary>
    Public Property PercorsoFile() As String
        Get
            Return mPercorsoFile
        End Get
        Set(ByVal value As String)
            mPercorsoFile = value
        End Set
    End Property

    ''' <summary>The archives found by the last SerHistDB, oldest first.</summary>
    Public ReadOnly Property HistoricalDb() As List(Of String)
        Get
            Return mHistoricalDb
        End Get
    End Property

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    ''' <summary>ConnectionString pointed at database Nome.</summary>
    Public Function ConnStrDb(ByVal Nome As String) As String
        Dim b As New SqlConnectionStringBuilder(mConnStr)
        b.InitialCatalog = Nome
        Return b.ConnectionString
    End Function

    ''' <summary>
    ''' Looks for the historical archives on the server and fills HistoricalDb. Returns False with
    ''' ExMessage set when the server can't be read.
    ''' </summary>
    Public Function SerHistDB() As Boolean
        Try
            mHistoricalDb.Clear()
            For Each n As String In ListaDatabase()
                If n.StartsWith(DB_DATI & "_", StringComparison.OrdinalIgnoreCase) AndAlso String.Compare(n, DB_CONF, True) <> 0 Then
                    mHistoricalDb.Add(n)
                End If
            Next
            mHistoricalDb.Sort(StringComparer.OrdinalIgnoreCase)
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Public Function EsisteDatabase(ByVal Nome As String) As Boolean
        For Each n As String In ListaDatabase()
            If String.Compare(n, Nome, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Creates CEAMTF_CONFIG and CEAMTF where they are missing, or lack their tables, and runs their
    ''' schema scripts. The first time the configuration schema is made, the install time is
    ''' recorded in property "Install". Returns False with ExMessage set on an error.
    ''' </summary>
    Public Function InstallaDatabase() As Boolean
        Try
            If CreaDatabase(DB_CONF, "CEAMTF_CONFIG.sql", "Proprieta") Then
                If Not ScriviInstallazione() Then Return False
            End If
            CreaDatabase(DB_DATI, "CEAMTF.sql", "Blocchi")
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves the data of CEAMTF into a new archive CEAMTF_yyMMddHHmmss (now) and empties CEAMTF.
    ''' Returns the archive's name, or "" with ExMessage set on an error; CEAMTF keeps its data then.
    ''' </summary>
    Public Function CreaArchivio() As String
        Dim Nome As String = DB_DATI & "_" & Now.ToString("yyMMddHHmmss")
        Try
            CreaDatabase(Nome, "CEAMTF.sql", "Blocchi")
            Using src As New SqlConnection(ConnStrDb(DB_DATI)), dst As New SqlConnection(ConnStrDb(Nome))
                src.Open()
                dst.Open()
                Dim t As SqlTransaction = dst.BeginTransaction
                Try
                    CopiaTabella("Blocchi", src, dst, t)
                    CopiaTabella("Misure", src, dst, t)
                    t.Commit()
                Catch
                    t.Rollback()
                    Throw
                End Try
                Using Comm As New SqlCommand("DELETE FROM dbo.Misure; DELETE FROM dbo.Blocchi", src)
                    Comm.ExecuteNonQuery()
                End Using
            End Using
            Return Nome
        Catch ex As Exception
            mExMessage = ex.Message
            Return ""
        End Try
    End Function

    Private Function ListaDatabase() As List(Of String)
        Dim l As New List(Of String)
        Using cnn As New SqlConnection(ConnStrDb("master"))
            cnn.Open()
            Using Comm As New SqlCommand("SELECT name FROM sys.databases", cnn), rd As SqlDataReader = Comm.ExecuteReader
                While rd.Read
                    l.Add(rd.GetString(0))
                End While
            End Using
        End Using
        Return l
    End Function

    ''' <summary>
    ''' Creates database Nome if missing, then runs the schema Script in it unless table Prova is
    ''' already there. Returns True when the script ran.
    ''' </summary>
    Private Function CreaDatabase(ByVal Nome As String, ByVal Script As String, ByVal Prova As String) As Boolean
        If Not EsisteDatabase(Nome) Then
            Dim sql As String = "CREATE DATABASE [" & Nome & "]"
            If mPercorsoFile <> "" Then
                sql &= " ON (NAME = N'" & Nome & "', FILENAME = N'" & Path.Combine(mPercorsoFile, Nome & ".mdf").Replace("'", "''") & "')"
            End If
            Using cnn As New SqlConnection(ConnStrDb("master"))
                cnn.Open()
                Using Comm As New SqlCommand(sql, cnn)
                    Comm.ExecuteNonQuery()
                End Using
            End Using
        End If
        Using cnn As New SqlConnection(ConnStrDb(Nome))
            cnn.Open()
            Using Comm As New SqlCommand("SELECT COUNT(*) FROM sys.tables WHERE name = @Nome", cnn)
                Comm.Parameters.AddWithValue("@Nome", Prova)
                If CInt(Comm.ExecuteScalar) > 0 Then Return False
            End Using
            For Each batch As String In Batches(Script)
                Using Comm As New SqlCommand(batch, cnn)
                    Comm.CommandTimeout = 300
                    Comm.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return True
    End Function

    ''' <summary>The batches of an embedded script: the text between lines holding only GO.</summary>
    Public Shared Function Batches(ByVal Script As String) As List(Of String)
        Dim l As New List(Of String)
        Dim cur As New System.Text.StringBuilder
        Using s As Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream(Script), rd As New StreamReader(s)
            Dim riga As String = rd.ReadLine
            While riga IsNot Nothing
                If String.Compare(riga.Trim, "GO", True) = 0 Then
                    If cur.ToString.Trim <> "" Then l.Add(cur.ToString)
                    cur.Length = 0
                Else
                    cur.AppendLine(riga)
                End If
                riga = rd.ReadLine
            End While
        End Using
        If cur.ToString.Trim <> "" Then l.Add(cur.ToString)
        Return l
    End Function

    ''' <summary>
    ''' Records the install time (DateTime.ToBinary, encrypted) as ControllaProva reads it. An
    ''' install time already there is never replaced.
    ''' </summary>
    Private Function ScriviInstallazione() As Boolean
        Dim gen As New ClassiGen.cGen
        Dim v As String = ""
        gen.ConnectionString = ConnStrDb(DB_CONF)
        Dim r As Integer = gen.LeggiProprieta("Install", v)
        If r < 0 Then mExMessage = gen.ExMessage : Return False
        If r = 0 AndAlso v <> "" Then Return True
        Dim c As New ClassiBase.cCrypto("elfo")
        If Not gen.ScriviProprieta("Install", c.EncryptData(Now.ToBinary.ToString)) Then
            mExMessage = gen.ExMessage
            Return False
        End If
        Return True
    End Function

    Private Sub CopiaTabella(ByVal Tabella As String, ByVal src As SqlConnection, ByVal dst As SqlConnection, ByVal t As SqlTransaction)
        Dim dt As New DataTable
        Using da As New SqlDataAdapter("SELECT * FROM dbo." & Tabella, src)
            da.Fill(dt)
        End Using
        Dim nomi As New List(Of String), par As New List(Of String)
        For Each c As DataColumn In dt.Columns
            nomi.Add(c.ColumnName)
            par.Add("@p" & c.Ordinal)
        Next
        Dim sql As String = "INSERT INTO dbo." & Tabella & " (" & String.Join(", ", nomi) & ") VALUES (" & String.Join(", ", par) & ")"
        For Each r As DataRow In dt.Rows
            Using Comm As New SqlCommand(sql, dst, t)
                For Each c As DataColumn In dt.Columns
                    Comm.Parameters.AddWithValue("@p" & c.Ordinal, r(c))
                Next
                Comm.ExecuteNonQuery()
            End Using
        Next
    End Sub
End Class
