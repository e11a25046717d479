' Reads and writes the history of probe state changes, meaning the maintenance and calibration
' flags of input and output probes, along with the name of the user who made each change.
' CaricaDati builds a filtered query from Inizio, Fine, Ingresso, TipoSonda and Sort and hands it
' to the base loader, and RiempiCampi maps the rows. InsertStato logs a change and sets the
' matching flag on the probe's configuration in one transaction. CambiaInManutenzione and
' CambiaInCalibrazione set a flag without logging it. UpdateLanguage localises the token that
' means "all probes".
Imports ClassiBase
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConfigurazioneCanali
Imports GestioneUtenti


Public Class cListaStato
    Inherits cMyTableCollPlus(Of cStato, Integer)
    Implements ClassiBase.ILanguage

    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite
    Private mUtente As New cUtente

    Private mInizio As Date
    Private mFine As Date
    Private mIngresso As String
    ''' <summary>
    ''' A value of -1 or less disables the probe-type filter. The default 0 filters on type 0.
    ''' </summary>
    Private mTipoSonda As Integer

    Private mNumRiga As Integer = 1
    ''' <summary>
    ''' Appended as-is to the query, so it must start with a space and hold a full ORDER BY clause.
    ''' The default shows the newest changes first.
    ''' </summary>
    Private mSort As String = " order by SN_Tempo desc"


    ''' <summary>
    ''' Token that, when it equals Ingresso, turns off the ID filter. UpdateLanguage may replace it,
    ''' so Ingresso must match the localised text.
    ''' </summary>
    Private mTutti As String = "TUTTI"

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
    ''' <summary>
    ''' Builds the filtered query and loads through the base class. The Inizio and Fine bounds are
    ''' inclusive.
    ''' </summary>
    Public Overloads Overrides Function CaricaDati() As Boolean
        Dim Res As Boolean = True

        mNumRiga = 1
        Dim MyQuery As String

        Dim MyQuerySonda As String = ""
        Dim MyQueryTS As String = ""
        Dim MyDataIn As String
        Dim MyDataFin As String

        ' Ingresso must be set before this call. Any value other than the "all" token becomes an
        ' exact SN_ID match, with quotes doubled.
        If mIngresso <> mTutti Then
            MyQuerySonda = " and SN_ID='" & mIngresso.Replace("'", "''") & "'"
        End If

        If mTipoSonda > -1 Then
            MyQueryTS = " and SN_TipoSonda=" & mTipoSonda
        End If

        ' Same year-day-month layout and separator fix as the stored timestamps, so the comparison
        ' works on text formatted the same way.
        MyDataIn = mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        MyDataFin = mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

        ' The inner join drops log rows whose SN_Utente has no matching user in Utenti.
        MyQuery = "SELECT SN_Tempo,SN_TipoSonda,SN_ID,SN_Campo,SN_Valore,US_Nome FROM StatoManutenzione inner join Utenti on SN_Utente=US_ID where SN_Tempo >= '" & MyDataIn & "' and SN_Tempo<= ' " & MyDataFin & "'" & MyQuerySonda & MyQueryTS & mSort

        SelectQuery = MyQuery
        Res = MyBase.CaricaDati()

        Return Res

    End Function
    ''' <summary>
    ''' Runs a caller-supplied query. It must return every column that RiempiCampi reads, including
    ''' US_Nome.
    ''' </summary>
    Public Overloads Function CaricaDati(ByVal Query As String) As Boolean

        Dim Res As Boolean = True

        mNumRiga = 1
        SelectQuery = Query
        Res = MyBase.CaricaDati

        Return Res

    End Function
    ''' <summary>
    ''' Adds no parameters, because log rows are written through InsertStato.
    ''' </summary>
    Protected Overrides Sub CompilaParametri(ByVal p As cStato, ByVal Comm As SqlCommand)

    End Sub

    ''' <summary>
    ''' Gives each row a sequence number in query order, which follows Sort. The user is stored by
    ''' name, taken from the join.
    ''' </summary>
    Protected Overrides Sub RiempiCampi(ByVal p As cStato, ByVal myRow As System.Data.DataRow)
        With p

            .Num = mNumRiga
            .Tempo = myRow.Item("SN_Tempo")
            .TipoSonda = myRow.Item("SN_TipoSonda")
            .ID = myRow.Item("SN_ID").ToString.Trim
            .Campo = myRow.Item("SN_Campo")
            .Valore = myRow.Item("SN_Valore")
            .Utente = myRow.Item("US_Nome").ToString.Trim

            mNumRiga += 1

        End With
    End Sub
    ''' <summary>
    ''' Logs the change with iUtente's ID and then sets the probe's flag. The log time is the
    ''' current time, not iStato.Tempo.
    ''' </summary>
    Public Function InsertStato(ByVal iStato As cStato, ByVal iUtente As cUtente) As Boolean

        Dim Res As Boolean = True

        Using MyConn As New SqlConnection(mConnStr)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
            Dim MyTransaction As SqlTransaction
            ' Both stored procedure calls share this transaction, so a failure in the flag update
            ' also undoes the log insert.
            MyTransaction = MyConn.BeginTransaction


            Try
                Dim MyQuery As String
                Dim Comm As SqlCommand
                Dim MyParam As SqlParameter


                MyQuery = "INSERT_STATOMANUTENZIONE"
                Comm = New SqlCommand(MyQuery, MyConn)
                Comm.CommandType = CommandType.StoredProcedure
                Comm.Transaction = MyTransaction

                MyParam = Comm.Parameters.Add("@Tempo", SqlDbType.VarChar, 20)
                MyParam.Value = Now.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

                MyParam = Comm.Parameters.Add("@TipoSonda", SqlDbType.TinyInt)
                MyParam.Value = CByte(iStato.TipoSonda)

                MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                MyParam.Value = iStato.ID

                MyParam = Comm.Parameters.Add("@Campo", SqlDbType.Int)
                MyParam.Value = iStato.Campo

                MyParam = Comm.Parameters.Add("@Valore", SqlDbType.Bit)
                MyParam.Value = iStato.Valore

                MyParam = Comm.Parameters.Add("@Utente", SqlDbType.SmallInt)
                MyParam.Value = iUtente.ID


                Comm.ExecuteNonQuery()


                ' Fallback procedure used when Campo or TipoSonda matches none of the cases below.
                MyQuery = "UPDATE_MAN_CONFCANALI"

                Select Case iStato.Campo

                    Case cStato.TIPO_CAMPO.TC_MANUTENZIONE
                        Select Case iStato.TipoSonda
                            Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                                MyQuery = "UPDATE_MAN_CONFCANALI"
                            Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                                MyQuery = "UPDATE_MAN_CONFUSCITE"
                        End Select
                    Case cStato.TIPO_CAMPO.TC_CALIBRAZIONE
                        Select Case iStato.TipoSonda
                            Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                                MyQuery = "UPDATE_CAL_CONFCANALI"
                            Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                                MyQuery = "UPDATE_CAL_CONFUSCITE"
                        End Select
                End Select

                Comm = New SqlCommand(MyQuery, MyConn)
                Comm.CommandType = CommandType.StoredProcedure
                Comm.Transaction = MyTransaction

                MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                MyParam.Value = iStato.ID

                ' The flag parameter's name must match the procedure chosen above. A Campo outside
                ' the two cases sends @ID alone.
                Select Case iStato.Campo
                    Case cStato.TIPO_CAMPO.TC_MANUTENZIONE
                        MyParam = Comm.Parameters.Add("@InManutenzione", SqlDbType.Bit)
                        MyParam.Value = iStato.Valore
                    Case cStato.TIPO_CAMPO.TC_CALIBRAZIONE
                        MyParam = Comm.Parameters.Add("@InCalibrazione", SqlDbType.Bit)
                        MyParam.Value = iStato.Valore
                End Select

                Comm.ExecuteNonQuery()

                MyTransaction.Commit()

            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                ' The rollback runs before Exit Function, which returns the default False, and
                ' then the Using block closes the connection.
                MyTransaction.Rollback()
                Exit Function
            End Try
        End Using
        Return Res

    End Function
    ''' <summary>
    ''' Sets only the maintenance flag: no log row and no transaction. An unrecognised TipoSonda
    ''' falls back to the input procedure.
    ''' </summary>
    Public Function CambiaInManutenzione(ByVal iStato As cStato) As Boolean
        Dim Res As Boolean = True

        Using MyConn As New SqlConnection(mConnStr)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
            Try
                Dim MyQuery As String
                Dim Comm As SqlCommand
                Dim MyParam As SqlParameter

                MyQuery = "UPDATE_MAN_CONFCANALI"
                Select Case iStato.TipoSonda
                    Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                        MyQuery = "UPDATE_MAN_CONFCANALI"
                    Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                        MyQuery = "UPDATE_MAN_CONFUSCITE"
                End Select

                Comm = New SqlCommand(MyQuery, MyConn)
                Comm.CommandType = CommandType.StoredProcedure

                MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                MyParam.Value = iStato.ID

                MyParam = Comm.Parameters.Add("@InManutenzione", SqlDbType.Bit)
                MyParam.Value = iStato.Valore

                Comm.ExecuteNonQuery()

            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
        End Using
        Return Res
    End Function
    ''' <summary>
    ''' Calibration counterpart of CambiaInManutenzione, with the same fallback to the input
    ''' procedure.
    ''' </summary>
    Public Function CambiaInCalibrazione(ByVal iStato As cStato) As Boolean

        Dim Res As Boolean = True

        Using MyConn As New SqlConnection(mConnStr)
            Try
                MyConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
            Try
                Dim MyQuery As String
                Dim Comm As SqlCommand
                Dim MyParam As SqlParameter

                MyQuery = "UPDATE_CAL_CONFCANALI"

                Select Case iStato.TipoSonda
                    Case VariabiliGlobali.TIPO_SONDA.TS_INPUT
                        MyQuery = "UPDATE_CAL_CONFCANALI"
                    Case VariabiliGlobali.TIPO_SONDA.TS_OUTPUT
                        MyQuery = "UPDATE_CAL_CONFUSCITE"
                End Select

                Comm = New SqlCommand(MyQuery, MyConn)
                Comm.CommandType = CommandType.StoredProcedure

                MyParam = Comm.Parameters.Add("@ID", SqlDbType.VarChar, 20)
                MyParam.Value = iStato.ID

                MyParam = Comm.Parameters.Add("@InCalibrazione", SqlDbType.Bit)
                MyParam.Value = iStato.Valore

                Comm.ExecuteNonQuery()

            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
        End Using
        Return Res

    End Function
    ''' <summary>
    ''' Replaces the "all" token only when the language has a ListaStato section. CercaVoce receives
    ''' the current text as its fallback.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("ListaStato") Then

            mTutti = Lang.CercaVoce("Tutti", mTutti)

        End If
    End Sub
End Class
