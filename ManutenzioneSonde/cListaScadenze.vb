' Keeps the maintenance and calibration deadlines of input and output probes and decides which
' ones need a reminder now. CaricaDati loads them from ScadenzeManutenzione joined to
' NotificaManutenzione, and RiempiCampi numbers the rows in deadline order. SalvaDati writes the
' collection back, using CompilaParametri for each item. CalcolaProssimeScadenze and
' GestioneManutenzione both read the loaded items, so CaricaDati must run first.
' GestioneManutenzione finds nothing to notify unless ListaIngressi and ListaUscite hold the
' probes whose IDs the deadlines name. AggiornaNotifica stores the time of the last reminder for
' one deadline.
Imports ClassiBase
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConfigurazioneCanali


Public Class cListaScadenze
    Inherits cMyTableCollPlus(Of cScadenza, Integer)

    ''' <summary>
    ''' Row counter used by RiempiCampi; CaricaDati resets it to 1 so each load numbers its rows
    ''' from 1.
    ''' </summary>
    Private mNumRiga As Integer = 1
    ''' <summary>
    ''' Earliest deadline of each kind, set only by CalcolaProssimeScadenze; it stays Nothing when
    ''' no loaded item has that kind.
    ''' </summary>
    Private mProssimaManutenzione As cScadenza
    Private mProssimaCalibrazione As cScadenza
    ''' <summary>
    ''' Deadlines due for a reminder, rebuilt from empty on each GestioneManutenzione call.
    ''' </summary>
    Private mNotifica As New List(Of cScadenza)
    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite

    Public Property ProssimaManutenzione() As cScadenza
        Get
            Return mProssimaManutenzione
        End Get
        Set(ByVal value As cScadenza)
            mProssimaManutenzione = value
        End Set
    End Property
    Public Property ProssimaCalibrazione() As cScadenza
        Get
            Return mProssimaCalibrazione
        End Get
        Set(ByVal value As cScadenza)
            mProssimaCalibrazione = value
        End Set
    End Property
    Public Property ListaIngressi() As cListaIngressi
        Get
            Return mListaIngressi
        End Get
        Set(ByVal value As cListaIngressi)
            mListaIngressi = value
        End Set
    End Property
    Public Property ListaUscite() As cConfUscite
        Get
            Return mListaUscite
        End Get
        Set(ByVal value As cConfUscite)
            mListaUscite = value
        End Set
    End Property
    Public ReadOnly Property Notifica() As List(Of cScadenza)
        Get
            Return mNotifica
        End Get
    End Property
    Protected Overloads Overrides Sub CompilaParametri(ByVal p As cScadenza, ByVal Comm As SqlCommand)

        Dim MyParam As SqlParameter

        MyParam = Comm.Parameters.Add("@Tempo", SqlDbType.VarChar, 20)
        ' The format puts year, then day, then month. The ":" in a .NET format string is the
        ' culture's time separator, so on a culture that uses "." the Replace turns it back into
        ' ":". The text then fits the 20-character VarChar.
        MyParam.Value = p.Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

        MyParam = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
        ' CByte throws OverflowException for enum values outside 0-255, which the TinyInt column
        ' cannot hold anyway.
        MyParam.Value = CByte(p.TipoSonda)

        MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
        MyParam.Value = p.ID

        MyParam = Comm.Parameters.Add("@TipoScadenza", SqlDbType.TinyInt)
        MyParam.Value = CByte(p.TipoScadenza)

    End Sub

    ''' <summary>
    ''' Maps one query row onto a deadline and gives it the next sequence number, so Num follows the
    ''' SM_Tempo order of the query.
    ''' </summary>
    Protected Overloads Overrides Sub RiempiCampi(ByVal p As cScadenza, ByVal myRow As DataRow)

        With p

            .Num = mNumRiga
            .Tempo = myRow.Item("SM_Tempo")
            .TipoSonda = myRow.Item("SM_TipoSonda")
            .ID = myRow.Item("SM_ID").ToString.Trim
            .TipoScadenza = myRow.Item("SM_TipoScadenza")
            ' The left outer join leaves NM_UltimaNotifica null for deadlines never notified.
            ' Assigning Nothing to a Date gives Date.MinValue, which ScadenzaManutenzione then
            ' treats as "never notified".
            If IsDBNull(myRow.Item("NM_UltimaNotifica")) Then
                .UltimaNotifica = Nothing
            Else
                .UltimaNotifica = myRow.Item("NM_UltimaNotifica")
            End If

            mNumRiga += 1

        End With
    End Sub
    Public Overloads Overrides Function CaricaDati() As Boolean
        mNumRiga = 1
        ' Deadlines without a notification row are still returned because of the left join. The
        ' ORDER BY fixes the numbering done in RiempiCampi.
        SelectQuery = "SELECT SM_Tempo,SM_TipoSonda,SM_ID,SM_TipoScadenza,NM_UltimaNotifica FROM ScadenzeManutenzione left outer join NotificaManutenzione on SM_TipoSonda=NM_TipoSonda and SM_ID=NM_ID and SM_TipoScadenza=NM_TipoScadenza order by SM_Tempo"
        Return MyBase.CaricaDati()
    End Function
    Public Overrides Function SalvaDati() As Boolean
        ' The delete has no WHERE clause, so when it runs the whole table is emptied. Rows come
        ' back only through INSERT_SCADENZEMANUTENZIONE with the parameters from CompilaParametri.
        DeleteQuery = "delete from ScadenzeManutenzione"
        StoredProcedure = "INSERT_SCADENZEMANUTENZIONE"
        Return MyBase.SalvaDati()
    End Function
    ''' <summary>
    ''' Clears both results first, so a deadline kind missing from the collection leaves its
    ''' property Nothing rather than a stale value.
    ''' </summary>
    Public Sub CalcolaProssimeScadenze()
        mProssimaManutenzione = Nothing
        mProssimaCalibrazione = Nothing

        For Each MyScad As cScadenza In mTipi.Values
            ValutaProssimoInt(MyScad)

        Next

    End Sub
    ''' <summary>
    ''' Keeps the earlier Tempo per kind. The comparison is strict, so on a tie the item seen first
    ''' wins. Kinds other than the two handled here are ignored.
    ''' </summary>
    Private Sub ValutaProssimoInt(ByVal vScad As cScadenza)
        Select Case vScad.TipoScadenza
            Case cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD
                If mProssimaManutenzione Is Nothing Then
                    mProssimaManutenzione = vScad
                Else
                    If mProssimaManutenzione.Tempo > vScad.Tempo Then
                        mProssimaManutenzione = vScad
                    End If
                End If
            Case cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                If mProssimaCalibrazione Is Nothing Then
                    mProssimaCalibrazione = vScad
                Else
                    If mProssimaCalibrazione.Tempo > vScad.Tempo Then
                        mProssimaCalibrazione = vScad
                    End If
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Upserts the last-notice time for one deadline, keyed by ID, probe type and deadline type. It
    ''' returns False and sets mExMessage if the connection or either query fails.
    ''' </summary>
    Public Function AggiornaNotifica(ByVal iScad As cScadenza) As Boolean

        Dim res As Boolean = True

        Using mConn As New SqlConnection(mConnStr)
            Try
                mConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                res = False
                ' Exit Function returns the function's default False, matching res, and leaving
                ' the Using block disposes the connection.
                Exit Function
            End Try

            Try

                ' Single quotes in the ID are doubled so the literal stays well formed. The enums
                ' are sent as their byte values, matching the TinyInt parameters used elsewhere.
                Dim MyQuery As String = "select * from NotificaManutenzione where NM_ID='" + iScad.ID.Replace("'", "''") + "' and NM_TipoSonda=" + CStr(CByte(iScad.TipoSonda)) + " and NM_TipoScadenza=" + CStr(CByte(iScad.TipoScadenza))
                Dim MyDataSet As New DataSet
                Dim MyAdapter As New SqlDataAdapter(MyQuery, mConn)
                MyAdapter.Fill(MyDataSet, "MyColl")

                ' An existing row means this deadline was notified before, so it is updated.
                ' Otherwise a new row is inserted. Both stored procedures take the same four
                ' parameters.
                If MyDataSet.Tables("MyColl").Rows.Count > 0 Then
                    MyQuery = "UPDATE_NOTIFICAMANUTENZIONE"
                    Dim Comm As New SqlCommand(MyQuery, mConn)
                    Comm.CommandType = CommandType.StoredProcedure

                    Dim MyParam As SqlParameter

                    MyParam = Comm.Parameters.Add("@UltimaNotifica", SqlDbType.VarChar, 20)
                    MyParam.Value = iScad.UltimaNotifica.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

                    MyParam = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
                    MyParam.Value = CByte(iScad.TipoSonda)

                    MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                    MyParam.Value = iScad.ID

                    MyParam = Comm.Parameters.Add("@TipoScadenza", SqlDbType.TinyInt)
                    MyParam.Value = CByte(iScad.TipoScadenza)
                    Comm.ExecuteNonQuery()
                Else
                    MyQuery = "INSERT_NOTIFICAMANUTENZIONE"
                    Dim Comm As New SqlCommand(MyQuery, mConn)
                    Comm.CommandType = CommandType.StoredProcedure

                    Dim MyParam As SqlParameter

                    MyParam = Comm.Parameters.Add("@UltimaNotifica", SqlDbType.VarChar, 20)
                    MyParam.Value = iScad.UltimaNotifica.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

                    MyParam = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
                    MyParam.Value = CByte(iScad.TipoSonda)

                    MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                    MyParam.Value = iScad.ID

                    MyParam = Comm.Parameters.Add("@TipoScadenza", SqlDbType.TinyInt)
                    MyParam.Value = CByte(iScad.TipoScadenza)
                    Comm.ExecuteNonQuery()
                End If
            Catch ex As Exception
                mExMessage = ex.Message
                res = False
                Exit Function
            End Try
        End Using


        Return res

    End Function

    ''' <summary>
    ''' Fills Notifica only with deadlines whose probe is found by ID in the matching list and is
    ''' enabled. Deadlines for unknown or disabled probes are skipped silently.
    ''' </summary>
    Public Function GestioneManutenzione() As Boolean
        Dim res As Boolean = True
        mNotifica.Clear()
        Try
            For Each MyScad As cScadenza In mTipi.Values
                Select Case MyScad.TipoSonda
                    Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                        If mListaIngressi.Tipi.Contains(MyScad.ID) Then
                            Dim MySonda As cMainIngresso = mListaIngressi.Tipi(MyScad.ID)
                            If MySonda.Abilitato Then
                                GestisciScadenzeManutenzione(MyScad, MySonda)

                            End If
                        End If


                    Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                        If mListaUscite.Tipi.Contains(MyScad.ID) Then
                            Dim MyUscita As cUscita = mListaUscite.Tipi(MyScad.ID)
                            If MyUscita.Abilitato Then
                                GestisciScadenzeManutenzione(MyScad, MyUscita)

                            End If
                        End If


                End Select
            Next
        Catch ex As Exception
            ' An exception stops the loop. Notifica keeps whatever was added before it, and the
            ' method returns False.
            mExMessage = ex.Message
            res = False
        End Try

        Return res

    End Function
    ''' <summary>
    ''' Input and output probes are handled alike through IManutenzione. A deadline goes on to the
    ''' time check only if its kind, calibration or maintenance, is enabled on that probe.
    ''' </summary>
    Private Sub GestisciScadenzeManutenzione(ByRef MyScad As cScadenza, ByVal MySonda As IManutenzione)

        Select Case MyScad.TipoScadenza
            Case cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                If MySonda.AbilitaCalibrazione Then
                    ScadenzaManutenzione(MyScad, MySonda)
                End If
            Case cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD
                If MySonda.AbilitaManutenzione Then
                    ScadenzaManutenzione(MyScad, MySonda)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Reminders start PrimaNotificaManutenzione hours before Tempo and then repeat every
    ''' OgniNotificaManutenzione hours. UltimaNotifica is only read here; AggiornaNotifica is what
    ''' stores it.
    ''' </summary>
    Private Function ScadenzaManutenzione(ByRef MyScad As cScadenza, ByVal MySonda As IManutenzione) As Boolean
        Dim Res As Boolean = False


        ' Example: with Tempo at hour 100 and a first-notice lead of 48, the window opens at hour
        ' 52, and nothing is added before then.
        If MyScad.Tempo.AddHours(-1 * MySonda.PrimaNotificaManutenzione) < Now Then

            ' A last notice from before the window opened, including Date.MinValue for never,
            ' counts as no notice yet in this window, so the first reminder is added at once.
            If MyScad.UltimaNotifica < MyScad.Tempo.AddHours(-1 * MySonda.PrimaNotificaManutenzione) Then
                mNotifica.Add(MyScad)
            Else
                ' Example: repeat every 24 hours, last notice at hour 70. The next reminder is
                ' added once the current time is past hour 94.
                If MyScad.UltimaNotifica.AddHours(MySonda.OgniNotificaManutenzione) < Now Then
                    mNotifica.Add(MyScad)
                End If


            End If


        End If

        Return Res

    End Function



End Class
