''' <summary>
''' Loads alarm history from StoricoAllarmi joined to Utenti into a collection of cAllarme, filtered
''' by a time range and optionally by input and alarm type. Callers set Inizio, Fine, Ingresso,
''' Allarme and optionally Sort, then call CaricaDati, which builds the SQL text and hands it to the
''' base loader; the overload instead runs whatever query it is given. History rows carry no ID
''' column, so RiempiCampi numbers them 1, 2, 3 in the order it is called, using a counter that both
''' loaders reset. UpdateLanguage can replace the word that means no filter, so callers must pass
''' that same translated word to skip a filter.
''' </summary>
Public Class cListaStorico
    Inherits ClassiBase.cMyTableCollPlus(Of cAllarme, Integer)
    Implements ClassiBase.ILanguage


    Private mInizio As Date
    Private mFine As Date
    Private mIngresso As String
    Private mAllarme As String
    Private mProssimoID As Integer = 1
    Private mSort As String
    ''' <summary>
    ''' Text that, when held by Ingresso or Allarme, turns that filter off; it starts as TUTTI and
    ''' may be replaced by UpdateLanguage.
    ''' </summary>
    Private mTutti As String

    Sub New()
        ' Sort is appended verbatim at the very end of the query, so it must be a complete ORDER
        ' BY clause like this default.
        mSort = "order by SA_DataOra"
        mTutti = "TUTTI"
    End Sub

    Public Property Inizio() As Date
        Get
            Return mInizio
        End Get
        Set(ByVal Value As Date)
            mInizio = Value
        End Set
    End Property
    Public Property Fine() As Date
        Get
            Return mFine
        End Get
        Set(ByVal Value As Date)
            mFine = Value
        End Set
    End Property
    Public Property Ingresso() As String
        Get
            Return mIngresso
        End Get
        Set(ByVal Value As String)
            mIngresso = Value
        End Set
    End Property
    Public Property Allarme() As String
        Get
            Return mAllarme
        End Get
        Set(ByVal Value As String)
            mAllarme = Value
        End Set
    End Property

    Public Property Sort() As String
        Get
            Return mSort
        End Get
        Set(ByVal Value As String)
            mSort = Value
        End Set
    End Property

    Public Overrides Function CaricaDati() As Boolean
        Dim ris As Boolean = True
        mProssimoID = 1

        Dim comando As String
        Dim strInizio, strFine As String
        Dim isIng, isAll As String
        isIng = ""
        isAll = ""

        ' Each filter fragment begins by closing the quote opened before strFine and leaves its
        ' own value's quote open; the final "' " in comando closes whichever literal came last.
        ' Quotes inside the value are doubled, so O'K becomes O''K.
        If mIngresso <> mTutti Then
            isIng = "' and SA_IDIngresso='" & mIngresso.Replace("'", "''")
        End If

        If mAllarme <> mTutti Then
            isAll = "' and SA_TipoAll='" & Replace(mAllarme, "'", "''")
        End If

        ' The format writes the day before the month, and the period-to-colon replace covers
        ' cultures whose time separator, which ':' stands for in a custom format, is a period.
        strInizio = MyClass.mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        strFine = MyClass.mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")

        comando = "SELECT SA_DataOra,SA_IDIngresso,SA_TipoAll,SA_DataOraAcc,SA_DataOraFine,SA_Codice,SA_Descr,US_Nome,SA_Note FROM StoricoAllarmi inner join Utenti on SA_Utente=US_ID where SA_DataOra >= '" & strInizio & "' and SA_DataOra<= ' " & strFine & isIng & isAll & "' " & mSort
        SelectQuery = comando
        ris = MyBase.CaricaDati
        Return ris
    End Function

    ''' <summary>
    ''' Runs the given query unchanged through the same RiempiCampi, so it must return the SA_ and
    ''' US_Nome columns read there.
    ''' </summary>
    Public Overloads Function CaricaDati(ByVal Query As String) As Boolean
        Dim ris As Boolean = True
        mProssimoID = 1
        SelectQuery = Query
        ris = MyBase.CaricaDati
        Return ris
    End Function
    Protected Overrides Sub CompilaParametri(ByVal p As cAllarme, ByVal Comm As System.Data.SqlClient.SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As cAllarme, ByVal myRow As System.Data.DataRow)
        With p
            'una volta giunto qui, i campi vengono riempiti

            .ID = mProssimoID
            .TempoInizio = myRow("SA_DataOra")
            .Ingresso = myRow("SA_IDIngresso").ToString.Trim
            .TipoAllarme = StringToAllarm(myRow("SA_TipoAll").ToString.Trim)
            If IsDBNull(myRow("SA_DataOraAcc")) Then
                .TempoAccettazione = Date.MinValue
            Else
                .TempoAccettazione = myRow("SA_DataOraAcc")
            End If
            If IsDBNull(myRow("SA_DataOraFine")) Then
                .TempoFine = Date.MinValue
            Else
                .TempoFine = myRow("SA_DataOraFine")
            End If
            If IsDBNull(myRow("SA_Codice")) Then
                .Codice = 0
            Else
                .Codice = myRow("SA_Codice")
            End If
            If IsDBNull(myRow("SA_Descr")) Then
                .ErrDescr = ""
            Else
                .ErrDescr = myRow("SA_Descr").ToString.Trim
            End If
            If IsDBNull(myRow("US_Nome")) Then
                .Utente = ""
            Else
                .Utente = myRow("US_Nome").ToString.Trim
            End If
            ' SA_Note is checked for presence because a query passed to the CaricaDati overload
            ' may leave it out; every other column read here must be present.
            If Not myRow.Table.Columns.Contains("SA_Note") OrElse IsDBNull(myRow("SA_Note")) Then
                .Note = ""
            Else
                .Note = myRow("SA_Note").ToString.Trim
            End If

            ' Advances the counter, so the third row filled after a reset gets ID 3.
            mProssimoID += 1

        End With
    End Sub

    ''' <summary>
    ''' mTutti is replaced with the looked-up Tutti entry only when SetSection finds the
    ''' fStoricoAllarmi section.
    ''' </summary>
    Public Sub UpdateLanguage(Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("fStoricoAllarmi") Then
            mTutti = Lang.CercaVoce("Tutti", mTutti)
        End If
    End Sub
End Class
