' Loads maintenance and calibration interventions on input and output probes from the
' InterventiManutenzione table, and records new ones through stored procedures. The filter
' properties Inizio, Fine, Ingresso, TipoSonda and Sort must be set before CaricaDati. CaricaDati
' builds the SELECT and lets the base collection fill one cManut per row through RiempiCampi,
' which numbers the rows in order. RegistraIntervento inserts an intervention and then recomputes
' the probe's next maintenance or calibration deadline, using the MTBM of the matching probe in
' ListaIngressi or ListaUscite. A failure returns False and leaves its text in mExMessage.
Imports System.Data.SqlClient
Imports ClassiBase
Imports GestioneUtenti
Imports ConfigurazioneCanali

Public Class cListaManut
    Inherits cMyTableCollPlus(Of cManut, Integer)
    Implements ILanguage

    ''' <summary>
    ''' RegistraIntervento searches these lookup lists by probe ID to read MTBM. They are used
    ''' exactly as the caller supplies them, since nothing in this class loads them.
    ''' </summary>
    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite
    Private mUtente As New cUtente

    Private mInizio As Date
    Private mFine As Date

    Private mIngresso As String
    Private mTipoSonda As Integer

    Private mNumRiga As Integer = 1

    ''' <summary>
    ''' This is appended verbatim after the WHERE filters, so a replacement must start with a space
    ''' and hold a full ORDER BY clause.
    ''' </summary>
    Private mSort As String = " order by IM_TempoInizio desc"
    ''' <summary>
    ''' This is the sentinel for "no ID filter". Ingresso must equal this text to load every probe,
    ''' and UpdateLanguage can translate it.
    ''' </summary>
    Private mTutti As String = "TUTTI"
    Private mErrIns As String = "Errore nella registrazione dell'intervento: "
    Private mErrScad As String = "Errore nell'aggiornamento delle scadenze: "
    Private mIDNon As String = "ID Ingresso/Uscita non trovato"

    Public Property Inizio() As Date
        Get
            Return mInizio
        End Get
        Set(ByVal value As Date)
            mInizio = value
        End Set
    End Property

    Public Property Fine() As Date
        Get
            Return mFine
        End Get
        Set(ByVal value As Date)
            mFine = value
        End Set
    End Property

    Public Property Ingresso() As String
        Get
            Return mIngresso
        End Get
        Set(ByVal value As String)
            mIngresso = value
        End Set
    End Property

    Public Property TipoSonda() As Integer
        Get
            Return mTipoSonda
        End Get
        Set(ByVal value As Integer)
            mTipoSonda = value
        End Set
    End Property

    Public Property Sort() As String
        Get
            Return mSort
        End Get
        Set(ByVal value As String)
            mSort = value
        End Set
    End Property

    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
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

    Public Overrides Function CaricaDati() As Boolean
        Dim ret As Boolean = True

        ' Reset so Num restarts at 1 on every load, and RiempiCampi adds one per row.
        mNumRiga = 1

        Dim strSel, sonStr, ingrStr As String
        ingrStr = ""
        sonStr = ""
        ' Ingresso must be set before loading. Single quotes are doubled so an ID containing an
        ' apostrophe stays inside the SQL literal.
        If mIngresso <> mTutti Then
            ingrStr = " and IM_ID='" & mIngresso.Replace("'", "''") & "'"
        End If
        ' Any TipoSonda below 0, such as -1, drops the probe-type filter, while 0 or 1 keeps only
        ' inputs or only outputs.
        If mTipoSonda > -1 Then
            sonStr = " and IM_TipoSonda=" & mTipoSonda
        End If

        ' The pattern writes the year, then the day, then the month. In a .NET format ':' is the
        ' culture's time separator, so the Replace turns a culture's "." back into colons.
        Dim inizStr As String = mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        Dim fineStr As String = mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        ' The two date conditions select every intervention that overlaps the window. One that
        ' started before Inizio but ended after it still matches, and so does one that spans the
        ' whole window.
        Dim selMask As String = "SELECT IM_TempoInizio,IM_TempoFine,IM_TipoSonda,IM_ID,IM_TipoIntervento,IM_CalibrazioneAlterata,IM_ValiditaCalibrazione,US_Nome,IM_Note FROM InterventiManutenzione inner join Utenti on IM_Utente=US_ID where IM_TempoFine >= '{0}' and IM_TempoInizio<= ' {1}'{2}{3}{4}"


        strSel = String.Format(selMask, inizStr, fineStr, ingrStr, sonStr, mSort)

        SelectQuery = strSel
        ' The base class runs SelectQuery and calls RiempiCampi once for each returned row.
        ret = MyBase.CaricaDati

        Return ret
    End Function

    ''' <summary>
    ''' Runs a query built by the caller instead. Its columns must match the ones RiempiCampi reads,
    ''' and numbering restarts at 1 as in the other overload.
    ''' </summary>
    Public Overloads Function CaricaDati(ByVal Query As String) As Boolean
        Dim ret As Boolean = True

        mNumRiga = 1
        SelectQuery = Query
        ret = MyBase.CaricaDati

        Return ret
    End Function


    Protected Overrides Sub CompilaParametri(ByVal p As cManut, ByVal Comm As SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As cManut, ByVal myRow As System.Data.DataRow)
        With p
            ' Num is the position in the result order, so with the default sort the most recent
            ' start gets 1.
            .Num = mNumRiga

            .TempoInizio = myRow.Item("IM_TempoInizio")
            .TempoFine = myRow.Item("IM_TempoFine")
            .TipoSonda = myRow.Item("IM_TipoSonda")
            ' Text columns are trimmed, and RegistraIntervento matches ID against the probe lists.
            .ID = myRow.Item("IM_ID").ToString.Trim
            .TipoIntervento = myRow.Item("IM_TipoIntervento")
            .CalibrazioneAlterata = myRow.Item("IM_CalibrazioneAlterata")
            .ValiditaCalibrazione = myRow.Item("IM_ValiditaCalibrazione")
            .Utente = myRow.Item("US_Nome").ToString.Trim
            .Note = myRow.Item("IM_Note").ToString.Trim
        End With

        mNumRiga += 1
    End Sub

    Public Function InsertIntervento(ByVal iManut As cManut, ByVal iUtente As cUtente) As Boolean
        Dim ret As Boolean = True

        ' Each call opens and disposes its own connection. If opening fails, the method stores the
        ' message and returns False without running the procedure.
        Using conn As New SqlConnection(mConnStr)
            Try
                conn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try

            Try
                Dim selMask As String = "INSERT_INTERVENTIMANUTENZIONE"
                Dim Comm As New SqlCommand(selMask, conn)
                Dim Param As SqlParameter

                Comm.CommandType = CommandType.StoredProcedure

                Param = Comm.Parameters.Add("@TempoInizio", SqlDbType.VarChar, 20)
                ' Dates go as 19-character text, which fits the 20-character parameter, in the
                ' same year-day-month layout as the query in CaricaDati.
                Param.Value = iManut.TempoInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                Param = Comm.Parameters.Add("@TempoFine", SqlDbType.VarChar, 20)
                Param.Value = iManut.TempoFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                Param = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
                ' CByte throws OverflowException for values outside 0 to 255, and the Catch below
                ' turns that into a False return with the message kept.
                Param.Value = CByte(iManut.TipoSonda)
                Param = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                Param.Value = iManut.ID
                Param = Comm.Parameters.Add("@TipoIntervento", SqlDbType.TinyInt)
                Param.Value = CByte(iManut.TipoIntervento)
                Param = Comm.Parameters.Add("@CalibrazioneAlterata", SqlDbType.Bit)
                Param.Value = iManut.CalibrazioneAlterata
                Param = Comm.Parameters.Add("@ValiditaCalibrazione", SqlDbType.Int)
                Param.Value = iManut.ValiditaCalibrazione
                Param = Comm.Parameters.Add("@Utente", SqlDbType.SmallInt)
                ' The user ID comes from the iUtente argument, not from this list's Utente
                ' property.
                Param.Value = iUtente.ID
                Param = Comm.Parameters.Add("@Note", SqlDbType.VarChar, 500)
                Param.Value = iManut.Note

                Comm.ExecuteNonQuery()

            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
        End Using

        Return ret
    End Function

    Public Function AggiornaScadenza(ByVal iScad As cScadenza) As Boolean
        Dim ret As Boolean = True

        Using conn As New SqlConnection(mConnStr)
            Try
                conn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try

            Try
                ' Passes one deadline to the stored procedure, identified by probe type, ID and
                ' deadline kind, together with its new time.
                Dim selMask As String = "UPDATE_SCADENZAMANUTENZIONE"
                Dim Comm As New SqlCommand(selMask, conn)
                Dim Param As SqlParameter

                Comm.CommandType = CommandType.StoredProcedure

                Param = Comm.Parameters.Add("@Tempo", SqlDbType.VarChar, 20)
                Param.Value = iScad.Tempo.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                Param = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
                Param.Value = CByte(iScad.TipoSonda)
                Param = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                Param.Value = iScad.ID
                Param = Comm.Parameters.Add("@TipoScadenza", SqlDbType.TinyInt)
                Param.Value = CByte(iScad.TipoScadenza)

                Comm.ExecuteNonQuery()

            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
        End Using

        Return ret
    End Function

    ''' <summary>
    ''' Returns False if the insert fails or any deadline update fails. iAggiornaScadenze comes back
    ''' True if at least one update succeeded, so the result can be False while iAggiornaScadenze is
    ''' True.
    ''' </summary>
    Public Function RegistraIntervento(ByVal iManut As cManut, ByRef iAggiornaScadenze As Boolean, ByVal iUtente As cUtente) As Boolean
        Try
            Dim ret As Boolean = True
            iAggiornaScadenze = False
            ' The insert is committed before any deadline work, so an unknown ID or a failed
            ' update below still leaves the intervention recorded.
            If InsertIntervento(iManut, iUtente) Then
                Dim Scad As cScadenza
                Dim mIngresso As cMainIngresso
                Dim mUscita As cUscita
                Select Case iManut.TipoIntervento
                    ' Maintenance resets the maintenance deadline to TempoFine plus the probe's
                    ' MTBM in days. For example, an MTBM of 90 sets the next maintenance 90 days
                    ' after the job ends.
                    Case cManut.TIPO_INTERVENTO.TI_MANUT_PROG, cManut.TIPO_INTERVENTO.TI_MANUT_STR
                        Scad = New cScadenza
                        Scad.TipoSonda = iManut.TipoSonda
                        Scad.ID = iManut.ID
                        Scad.TipoScadenza = cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD
                        Select Case Scad.TipoSonda
                            Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                                ' The ID is looked up in the list for the probe's kind. If it is
                                ' missing, the method returns False at once without touching any
                                ' deadline.
                                If mListaIngressi.Tipi.Contains(Scad.ID) Then
                                    mIngresso = mListaIngressi.Tipi(Scad.ID)
                                    Scad.Tempo = iManut.TempoFine.AddDays(mIngresso.MTBM)
                                Else
                                    mExMessage = mIDNon
                                    Return False
                                End If
                            Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                                If mListaUscite.Tipi.Contains(Scad.ID) Then
                                    mUscita = mListaUscite.Tipi(Scad.ID)
                                    Scad.Tempo = iManut.TempoFine.AddDays(mUscita.MTBM)
                                Else
                                    mExMessage = mIDNon
                                    Return False
                                End If
                        End Select
                        If Not AggiornaScadenza(Scad) Then
                            mExMessage = mErrScad & mExMessage
                            ret = False
                        Else
                            iAggiornaScadenze = True
                        End If
                    ' Calibration takes its validity from the intervention rather than from the
                    ' probe list. For example, a ValiditaCalibrazione of 180 puts the next
                    ' calibration 180 days after TempoFine.
                    Case cManut.TIPO_INTERVENTO.TI_CALIBR_PROG, cManut.TIPO_INTERVENTO.TI_CALIBR_STR
                        Scad = New cScadenza
                        Scad.TipoSonda = iManut.TipoSonda
                        Scad.ID = iManut.ID
                        Scad.TipoScadenza = cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                        Scad.Tempo = iManut.TempoFine.AddDays(iManut.ValiditaCalibrazione)
                        If Not AggiornaScadenza(Scad) Then
                            mExMessage = mErrScad & mExMessage
                            ret = False
                        Else
                            iAggiornaScadenze = True
                        End If
                End Select
                ' This runs after the type branches, so an altered calibration sets the
                ' calibration deadline to the current time. That replaces any value a calibration
                ' intervention has just written.
                If iManut.CalibrazioneAlterata Then
                    Scad = New cScadenza
                    Scad.TipoSonda = iManut.TipoSonda
                    Scad.ID = iManut.ID
                    Scad.TipoScadenza = cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                    Scad.Tempo = Now
                    If Not AggiornaScadenza(Scad) Then
                        mExMessage = mErrScad & mExMessage
                        ret = False
                    Else
                        iAggiornaScadenze = True
                    End If
                End If
            Else
                ' mExMessage already holds the insert's own error, and here it gets the localized
                ' insert-error text as a prefix.
                mExMessage = mErrIns & mExMessage
                Return False
            End If

            Return ret
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' All four texts come from the "ListaManut" section. Changing mTutti here also changes
        ' which Ingresso value turns off the ID filter.
        If Lang.SetSection("ListaManut") Then
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mErrIns = Lang.CercaVoce("ErrIns", mErrIns)
            mErrScad = Lang.CercaVoce("ErrScad", mErrScad)
            mIDNon = Lang.CercaVoce("IDNon", mIDNon)
        End If
    End Sub
End Class
