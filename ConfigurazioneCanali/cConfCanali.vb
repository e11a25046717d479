Imports System.Data.SqlClient

''' <summary>
''' The inputs of ConfCanali (CEAMTF_CONFIG), keyed by ID, with their groups in IngressiGruppi.
''' The licence's limits are set on it before loading: after CaricaDati at most MaxIngressi
''' inputs stay enabled (in ID order) and, with BloccoDispositivi, only inputs of
''' UnicoDispositivo.
''' </summary>
<Serializable()> _
Public Class cConfCanali
    Inherits ClassiBase.cMyTableCollGroup(Of cMainIngresso, String)

    ''' <summary>
    ''' Defaults to Integer.MaxValue, so there is no limit on enabled inputs until a licence value
    ''' is set. Both CaricaDati and PuoAbilitare compare counts against it, and it must be set
    ''' before CaricaDati runs.
    ''' </summary>
    Private mMaxIngressi As Integer = Integer.MaxValue
    ''' <summary>
    ''' With UnicoDispositivo it restricts enabling to one device. CaricaDati reads both only while
    ''' loading, so changing them later has no effect until the next load.
    ''' </summary>
    Private mBloccoDispositivi As Boolean
    Private mBloccoIndirizzi As Boolean
    Private mUnicoDispositivo As String = ""

    Public Sub New()
        ' The query's order does not decide which inputs keep the quota. CaricaDati walks mTipi,
        ' whose keys sort as strings, so "10" comes before "2".
        SelectQuery = "SELECT * FROM ConfCanali ORDER BY CC_ID"
        DeleteQuery = "DELETE FROM ConfCanali"
        ' The procedure receives the parameters built by ScriviSonda and CompilaParametri. Their
        ' names must match its parameters, one set per input saved.
        StoredProcedure = "INSERT_CONFCANALI"
    End Sub

    Public Property MaxIngressi() As Integer
        Get
            Return mMaxIngressi
        End Get
        Set(ByVal value As Integer)
            mMaxIngressi = value
        End Set
    End Property
    Public Property BloccoDispositivi() As Boolean
        Get
            Return mBloccoDispositivi
        End Get
        Set(ByVal value As Boolean)
            mBloccoDispositivi = value
        End Set
    End Property
    Public Property BloccoIndirizzi() As Boolean
        Get
            Return mBloccoIndirizzi
        End Get
        Set(ByVal value As Boolean)
            mBloccoIndirizzi = value
        End Set
    End Property
    Public Property UnicoDispositivo() As String
        Get
            Return mUnicoDispositivo
        End Get
        Set(ByVal value As String)
            mUnicoDispositivo = value
        End Set
    End Property

    ''' <summary>
    ''' The base load runs first; on its failure nothing is filtered. The device lock is applied
    ''' before counting, so inputs it disables take no quota. Example: MaxIngressi 2, enabled A, B,
    ''' C, with A on another device under BloccoDispositivi. A goes off, B and C stay on. Without
    ''' the lock, A and B stay on and C goes off.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        If Not MyBase.CaricaDati() Then Return False
        Dim Abilitati As Integer = 0
        For Each p As cIngresso In mTipi.Values
            If mBloccoDispositivi AndAlso p.Dispositivo <> mUnicoDispositivo Then p.Abilitato = False
            If p.Abilitato Then
                ' The counter grows only for inputs that stay enabled. Once it reaches the limit,
                ' every later enabled input is switched off.
                If Abilitati >= mMaxIngressi Then p.Abilitato = False Else Abilitati += 1
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when one more input may be enabled besides Escluso (the one being edited).
    ''' </summary>
    Public Function PuoAbilitare(ByVal Escluso As String) As Boolean
        ' Escluso is left out so the input being edited is not counted against itself. Example:
        ' MaxIngressi 3 with two other inputs enabled gives True. With three others it gives
        ' False, whatever Escluso's own state.
        Dim n As Integer = 0
        For Each p As cIngresso In mTipi.Values
            If p.Abilitato And p.ID <> Escluso Then n += 1
        Next
        Return n < mMaxIngressi
    End Function

    ''' <summary>
    ''' Column names are the property names prefixed with CC_, and the shared probe columns go
    ''' through LeggiSonda with the same prefix. Text fields are trimmed except the webcam password,
    ''' which keeps its spaces.
    ''' </summary>
    Protected Overrides Sub RiempiCampi(ByVal p As cMainIngresso, ByVal r As DataRow)
        p.LeggiSonda(r, "CC_")
        p.UM = r("CC_UM").ToString.Trim
        p.Decimali = CInt(r("CC_Decimali"))
        p.TempoCampionamento = CInt(r("CC_TempoCampionamento"))
        p.DataLogger = CBool(r("CC_DataLogger"))
        p.Formula = r("CC_Formula").ToString.Trim
        p.Sorgente = r("CC_Sorgente").ToString.Trim
        p.Procedura = r("CC_Procedura").ToString.Trim
        p.Immagine = r("CC_Immagine").ToString.Trim
        p.Varie = r("CC_Varie").ToString.Trim
        ' A NULL column leaves the empty list created with the input.
        If Not IsDBNull(r("CC_Etichette")) Then p.ListaEtichette = ClassiBase.GlobalFunctions.Deserialize(CType(r("CC_Etichette"), Byte()))
        ' Columns are numbered from 1. Slot i reads CC_Allarme(i+1), and its two actions read
        ' CC_Attivita and CC_Uscita with the slot number then 1 or 2. Slot 0's second action is
        ' CC_Attivita12.
        For i As Integer = 0 To cIngresso.NUM_ALLARMI - 1
            ' Slot 4 is the communication alarm: it has no type or set point columns.
            If i < 4 Then
                p.Allarme(i) = CInt(r("CC_Allarme" & i + 1))
                p.SetPoint(i) = CSng(r("CC_Sp" & i + 1))
            End If
            p.Ritardo(i) = CInt(r("CC_Ritardo" & i + 1))
            p.Criticita(i) = CShort(r("CC_Criticita" & i + 1))
            p.Attivita1(i) = CInt(r("CC_Attivita" & i + 1 & "1"))
            p.Uscita1(i) = r("CC_Uscita" & i + 1 & "1").ToString.Trim
            p.Attivita2(i) = CInt(r("CC_Attivita" & i + 1 & "2"))
            p.Uscita2(i) = r("CC_Uscita" & i + 1 & "2").ToString.Trim
        Next
        For i As Integer = 0 To cIngresso.NUM_WEBCAM - 1
            Dim n As String = (i + 1).ToString
            p.WebCamStato(i) = CInt(r("CC_WebCamStato" & n))
            p.WebCamDevice(i) = r("CC_WebCamDevice" & n).ToString.Trim
            p.WebCamRate(i) = CInt(r("CC_WebCamRate" & n))
            p.WebCamImageUri(i) = r("CC_WebCamImageUri" & n).ToString.Trim
            p.WebCamAbilitaCredenziali(i) = CBool(r("CC_WebCamCredenziali" & n))
            p.WebCamUserName(i) = r("CC_WebCamUserName" & n).ToString.Trim
            p.WebCamPassword(i) = r("CC_WebCamPassword" & n).ToString
            p.WebCamDomain(i) = r("CC_WebCamDomain" & n).ToString.Trim
        Next
    End Sub

    ''' <summary>
    ''' This mirrors RiempiCampi, slot for slot, with parameter names lacking the CC_ prefix. CByte
    ''' throws OverflowException for any decimals, alarm, action or webcam value outside 0 to 255,
    ''' which stops the save.
    ''' </summary>
    Protected Overrides Sub CompilaParametri(ByVal p As cMainIngresso, ByVal c As SqlCommand)
        p.ScriviSonda(c)
        With c.Parameters
            .Add("@UM", SqlDbType.VarChar, 20).Value = p.UM
            .Add("@Decimali", SqlDbType.TinyInt).Value = CByte(p.Decimali)
            .Add("@TempoCampionamento", SqlDbType.Int).Value = p.TempoCampionamento
            .Add("@DataLogger", SqlDbType.Bit).Value = p.DataLogger
            .Add("@Formula", SqlDbType.VarChar, 500).Value = p.Formula
            .Add("@Sorgente", SqlDbType.VarChar, 20).Value = p.Sorgente
            .Add("@Procedura", SqlDbType.VarChar, 255).Value = p.Procedura
            .Add("@Immagine", SqlDbType.VarChar, 255).Value = p.Immagine
            .Add("@Varie", SqlDbType.VarChar, 255).Value = p.Varie
            ' A size of -1 declares VarBinary(max), so the serialized labels are not truncated.
            .Add("@Etichette", SqlDbType.VarBinary, -1).Value = ClassiBase.GlobalFunctions.Serialize(p.ListaEtichette)
            For i As Integer = 0 To cIngresso.NUM_ALLARMI - 1
                Dim n As String = (i + 1).ToString
                ' Slot 4 sends no type or set point, matching the columns RiempiCampi reads.
                If i < 4 Then
                    .Add("@Allarme" & n, SqlDbType.TinyInt).Value = CByte(p.Allarme(i))
                    .Add("@Sp" & n, SqlDbType.Real).Value = p.SetPoint(i)
                End If
                .Add("@Ritardo" & n, SqlDbType.Int).Value = p.Ritardo(i)
                .Add("@Criticita" & n, SqlDbType.SmallInt).Value = p.Criticita(i)
                .Add("@Attivita" & n & "1", SqlDbType.TinyInt).Value = CByte(p.Attivita1(i))
                .Add("@Uscita" & n & "1", SqlDbType.VarChar, 20).Value = p.Uscita1(i)
                .Add("@Attivita" & n & "2", SqlDbType.TinyInt).Value = CByte(p.Attivita2(i))
                .Add("@Uscita" & n & "2", SqlDbType.VarChar, 20).Value = p.Uscita2(i)
            Next
            For i As Integer = 0 To cIngresso.NUM_WEBCAM - 1
                Dim n As String = (i + 1).ToString
                .Add("@WebCamStato" & n, SqlDbType.TinyInt).Value = CByte(p.WebCamStato(i))
                .Add("@WebCamDevice" & n, SqlDbType.VarChar, 100).Value = p.WebCamDevice(i)
                .Add("@WebCamRate" & n, SqlDbType.Int).Value = p.WebCamRate(i)
                .Add("@WebCamImageUri" & n, SqlDbType.VarChar, 255).Value = p.WebCamImageUri(i)
                .Add("@WebCamCredenziali" & n, SqlDbType.Bit).Value = p.WebCamAbilitaCredenziali(i)
                .Add("@WebCamUserName" & n, SqlDbType.VarChar, 50).Value = p.WebCamUserName(i)
                .Add("@WebCamPassword" & n, SqlDbType.VarChar, 50).Value = p.WebCamPassword(i)
                .Add("@WebCamDomain" & n, SqlDbType.VarChar, 50).Value = p.WebCamDomain(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The query must return the input ID first and the group number second, as CaricaGruppiSonde
    ''' reads them by position.
    ''' </summary>
    Protected Overrides Sub CaricaGruppi(ByVal cnn As SqlConnection)
        CaricaGruppiSonde(mTipi, cnn, "SELECT IG_Ingresso, IG_Gruppo FROM IngressiGruppi")
    End Sub

    ''' <summary>
    ''' The delete and the inserts run on the caller's transaction t, so they commit or roll back
    ''' with the input row itself.
    ''' </summary>
    Protected Overrides Sub SalvaGruppi(ByVal p As cMainIngresso, ByVal t As SqlTransaction, ByVal cnn As SqlConnection)
        SalvaGruppiSonda(p, t, cnn, "DELETE FROM IngressiGruppi WHERE IG_Ingresso = @ID", "INSERT INTO IngressiGruppi (IG_Ingresso, IG_Gruppo) VALUES (@ID, @Gruppo)")
    End Sub

    ''' <summary>
    ''' Reads every membership row at once (columns: probe ID, group); a probe with none gets
    ''' group "1", which Appartiene matches against any filter.
    ''' </summary>
    Friend Shared Sub CaricaGruppiSonde(ByVal Tipi As SortedList, ByVal cnn As SqlConnection, ByVal Query As String)
        ' Memberships are cleared first so a reload does not keep groups that were removed in the
        ' database.
        For Each p As cSonda In Tipi.Values
            p.Gruppi.Clear()
        Next
        Using Comm As New SqlCommand(Query, cnn), rd As SqlDataReader = Comm.ExecuteReader()
            While rd.Read()
                ' Rows whose ID is not in Tipi are skipped, and duplicate rows add a group only
                ' once. CShort throws on a NULL or out-of-range group.
                Dim id As String = rd.GetValue(0).ToString.Trim
                Dim gr As Short = CShort(rd.GetValue(1))
                If Tipi.Contains(id) Then
                    Dim p As cSonda = Tipi(id)
                    If Not p.Gruppi.Contains(gr.ToString) Then p.Gruppi.Add(gr.ToString, gr)
                End If
            End While
        End Using
        For Each p As cSonda In Tipi.Values
            ' A probe left without groups gets group "1". If it is then saved, SalvaGruppiSonda
            ' writes that group as a real row.
            If p.Gruppi.Count = 0 Then p.Gruppi.Add("1", CShort(1))
        Next
    End Sub

    ''' <summary>
    ''' All rows of p.ID are deleted, then one row is inserted per key of Gruppi. Each key is turned
    ''' back into a number with CShort, so keys must be numeric text. An empty Gruppi leaves the
    ''' probe with no rows.
    ''' </summary>
    Friend Shared Sub SalvaGruppiSonda(ByVal p As cSonda, ByVal t As SqlTransaction, ByVal cnn As SqlConnection, ByVal Del As String, ByVal Ins As String)
        Using Comm As New SqlCommand(Del, cnn, t)
            Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20).Value = p.ID
            Comm.ExecuteNonQuery()
        End Using
        For Each g As String In p.Gruppi.Keys
            Using Comm As New SqlCommand(Ins, cnn, t)
                Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20).Value = p.ID
                Comm.Parameters.Add("@Gruppo", SqlDbType.SmallInt).Value = CShort(g)
                Comm.ExecuteNonQuery()
            End Using
        Next
    End Sub

End Class
