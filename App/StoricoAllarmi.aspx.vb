' Lists the alarm history in a grid bound to SqlDataSource1 and exports the same rows through a
' Crystal report. On each request the data source's Load handler reloads the input configuration,
' fills the dropdowns and a default one-week range on the first request, and rebuilds the SELECT
' from the date range, alarm type and input filters, limited to the user's groups when groups are
' enabled. Exporting runs Esporta, then PopolaReport, then ScriviElementoColl for each row; these
' reload the alarms with the same filters and the grid's sort, apply the same group rules row by
' row, and number rows through mNumElemento. Page_Init must run first, because it sets MyMaster,
' applies translations and sets the column date formats that the other handlers rely on.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class StoricoAllarmi
    Inherits System.Web.UI.Page
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Input configuration, reloaded on each request in SqlDataSource1_Load; it feeds the input
    ''' dropdown, the group filter of the query and the input tooltips in ToolTipRighe.
    ''' </summary>
    Private mIngressi As New ConfigurazioneCanali.cListaIngressi
    ''' <summary>
    ''' Lets Cerca reset the grid page only once for each page instance.
    ''' </summary>
    Private mCerca As Boolean = False
    ''' <summary>
    ''' Set in Page_Init; every other handler reads the global settings, connection string and user
    ''' through it, so none of them may run before Init.
    ''' </summary>
    Private MyMaster As MasterPopup
    Private MyRep As CrystalDecisions.CrystalReports.Engine.ReportDocument
    ''' <summary>
    ''' Running row number of the exported report; PopolaReport sets it to 1 before the rows are
    ''' written.
    ''' </summary>
    Private mNumElemento As Integer = 0

    ' Frasi lingua
    Private mTutti As String = "TUTTI"
    ''' <summary>
    ''' Defaults that UpdateLanguage may replace; mTutti is also the dropdown entry compared in
    ''' CaricaDati, so it must be translated before the dropdowns are filled, which Page_Init
    ''' ensures.
    ''' </summary>
    Private mInInv As String = "Data di Inizio non valida!"
    Private mFineInv As String = "Data di Fine non valida!"
    Private mRepFileName As String = "Allarmi"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mIngresso As String = ", ingresso: "
    Private mAllarme As String = ", allarme: "
    Private mUser As String = "UTENTE: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Allarmi"
    Private mRepIdCol As String = "ID All."

    ''' <summary>
    ''' The SELECT is rebuilt here on each request, including postbacks, so the grid always queries
    ''' with the filter values the controls hold at that moment.
    ''' </summary>
    Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlDataSource1.Load
        mIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        mIngressi.CaricaDati()
        ' The dropdown items and dates are set only on the first request; on postbacks the
        ' controls keep them and the user's choices.
        If Not IsPostBack Then
            ddlAll.Items.Clear()
            ddlAll.Items.Add(mTutti)
            ddlAll.Items.Add("H")
            ddlAll.Items.Add("HH")
            ddlAll.Items.Add("L")
            ddlAll.Items.Add("LL")
            ddlAll.Items.Add("C")
            ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            ddlEsporta.Items.Add("Word")
            ddlEsporta.Items.Add("PDF")
            ddlEsporta.Items.Add("RTF")
            CaricaListaIngressi()
            ' The default range is the last seven days up to now, e.g. from 12:00 seven days back
            ' to 12:00 today.
            tbDa.Text = Format(Now.AddDays(-7), MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            tbA.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            ' Impostazione del formato data nella traduzione
            Dim inSeparator As String = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator
            ' The colons of the time part are replaced by the UI culture's time separator, so the
            ' calendar's format matches the text typed into the boxes.
            Me.CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", inSeparator)
            Me.CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", inSeparator)
        End If
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub

    Private Sub CaricaDati()
        Dim AddStr As String = ""
        Dim WhereGr As String = ""

        Dim firstGDP As Boolean = True
        Dim p As ConfigurazioneCanali.cMainIngresso
        Dim DT As DateTime
        Dim MyWhere, DaStr, AStr As String
        Dim Da As DateTime

        ' An accepted start date is stored in ViewState so a later invalid entry can fall back to
        ' it.
        If IsDate(Trim(tbDa.Text)) Then
            Da = CDate(Trim(tbDa.Text))
            ViewState("Da") = Da
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            ' On an invalid date the message is shown and the last valid date of this page is used
            ' again, so the query keeps its previous range.
            Da = CDate(ViewState("Da"))
        End If
        If IsDate(Trim(tbA.Text)) Then
            DT = CDate(Trim(tbA.Text))
            ViewState("A") = DT
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            DT = CDate(ViewState("A"))
        End If

        ' Dates go into the SQL text in year-day-month order; the ":" in a .NET format string
        ' emits the culture's time separator, so any "." is turned back into ":". Example: day 3
        ' of month 6 at 14.05 gives "yyyy-03-06 14:05:00".
        DaStr = Da.ToString("yyyy-dd-MM HH:mm:ss")
        DaStr = DaStr.Replace(".", ":")
        AStr = DT.ToString("yyyy-dd-MM HH:mm:ss")
        AStr = AStr.Replace(".", ":")
        ' Both bounds are inclusive.
        MyWhere = " where SA_DataOra>='" & DaStr & "' and SA_DataOra<='" & AStr & "' "

        ' The alarm type is filtered only when an entry other than the "all" item is chosen;
        ' single quotes are doubled.
        If ddlAll.Text.Trim <> mTutti Then
            AddStr = " and SA_TipoAll='" & Trim(ddlAll.Text).Replace("'", "''") & "' "
        End If
        ' With "all" inputs and groups enabled, the user is limited to the inputs of their groups
        ' through an OR list, e.g. inputs A and B give " and (SA_IDIngresso='A' or
        ' SA_IDIngresso='B')".
        If ddlIng.Text.Trim = mTutti Then
            If MyMaster.MyGlobal.gAbGruppi Then
                ' A user in group "1" who is not forced to a group gets no input filter.
                If Not (MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And MyMaster.MyGlobal.gUtente.ForzaGruppo = False) Then
                    For Each p In mIngressi.Tipi.Values
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(p.Gruppi) Then
                            If firstGDP Then
                                firstGDP = False
                                WhereGr = " and (SA_IDIngresso='" & p.ID & "'"
                            Else
                                WhereGr = WhereGr & " or SA_IDIngresso='" & p.ID & "'"
                            End If
                        End If
                    Next
                    ' When the user belongs to no input's group, the clause compares with an empty
                    ' ID instead of leaving inputs unfiltered.
                    If WhereGr = "" Then
                        WhereGr = " and SA_IDIngresso=''"
                    Else
                        WhereGr = WhereGr & ")"
                    End If
                End If
            End If
        Else
            ' A single chosen input replaces any group filtering.
            WhereGr = " and SA_IDIngresso='" & Trim(ddlIng.Text).Replace("'", "''") & "' "
        End If
        ' The inner join lists only alarms whose SA_Utente has a row in Utenti; the newest alarms
        ' come first.
        SqlDataSource1.SelectCommand = _
            "SELECT [SA_DataOra], [SA_IDIngresso], [SA_TipoAll], [SA_DataOraAcc], [SA_DataOraFine], [SA_Codice], [US_Nome], [SA_Descr], [SA_Note]" _
                & " FROM [StoricoAllarmi]" _
                & " inner join [Utenti] on [SA_Utente]=[US_ID] " _
                & MyWhere & AddStr & WhereGr _
                & " ORDER BY [SA_DataOra] DESC"
    End Sub

    ''' <summary>
    ''' The search only resets paging; the query itself is rebuilt from the controls in
    ''' SqlDataSource1_Load.
    ''' </summary>
    Protected Sub bCerca_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bCerca.Click
        Cerca()
    End Sub

    ''' <summary>
    ''' Builds the report from the filtered alarms and streams it to the response in the format
    ''' chosen in ddlEsporta; a failure while building shows a message and nothing is sent.
    ''' </summary>
    Public Sub Esporta()
        Dim myColl As New Collection
        Dim myEsporta = New ClassiBase.cEsporta
        Try
            MyRep = New ModuloAllarmi.crAllarmi()
            PopolaReport(myColl)
            ' PopolaReport has already shown the message for an invalid date and returned early;
            ' this check stops the export in that case.
            If Not (IsDate(Trim(tbDa.Text)) AndAlso IsDate(Trim(tbA.Text))) Then Exit Sub
            MyRep.SetDataSource(myColl)
            ' The cases must match the texts added to ddlEsporta in SqlDataSource1_Load; any other
            ' text leaves the exporter's default type.
            Select Case ddlEsporta.Text
                Case "Excel"
                    myEsporta.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.EXCEL
                Case "Word"
                    myEsporta.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.WORD
                Case "PDF"
                    myEsporta.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.PDF
                Case "RTF"
                    myEsporta.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.RTF
            End Select
            myEsporta.MyReportDocument = MyRep
            myEsporta.FileName = mRepFileName
        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & ex.Message)
            Exit Sub
        End Try
        ' EsportaWeb reports failure by returning False, and ExMessage then holds the text shown
        ' to the user.
        If Not myEsporta.EsportaWeb(Response) Then
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & myEsporta.ExMessage)
        End If
        ' The collection is cleared once the export has been attempted.
        myColl.Clear()
    End Sub

    ''' <summary>
    ''' Turns one alarm into a print row with dates as text, the next running ID and the key "K"
    ''' plus that ID.
    ''' </summary>
    Private Sub ScriviElementoColl(ByVal MyAll As ModuloAllarmi.cAllarme, ByVal MyColl As Collection)
        Dim DateNull As New DateTime, MyDet As ModuloAllarmi.cAllarmeStampa, MyStr, MyStrFn, MyTipoAll As String
        MyDet = New ModuloAllarmi.cAllarmeStampa
        With MyAll
            ' A default DateTime means the time was never set (not accepted or not ended), and it
            ' is printed as empty text.
            If .TempoAccettazione = DateNull Then
                MyStr = ""
            Else
                MyStr = Format(.TempoAccettazione, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            End If
            If .TempoFine = DateNull Then
                MyStrFn = ""
            Else
                MyStrFn = Format(.TempoFine, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            End If
            MyTipoAll = ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(.TipoAllarme)
            Dim codice As Integer
            ' Only communication-error alarms carry a code in the report; every other type prints
            ' an empty code.
            If MyAll.TipoAllarme = ConfigurazioneCanali.cIngresso.TIPO_ALLARME.Errore_Com Then
                codice = MyAll.Codice
                With MyDet
                    .ID = CType(mNumElemento, String)
                    .TempoInizio = Format(MyAll.TempoInizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    .TempoFine = MyStrFn
                    .TempoAccettazione = MyStr
                    .Ingresso = MyAll.Ingresso
                    .Codice = codice.ToString
                    .Utente = MyAll.Utente
                    .TipoAllarme = MyTipoAll
                End With
            Else
                With MyDet
                    .ID = CType(mNumElemento, String)
                    .TempoInizio = Format(MyAll.TempoInizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    .TempoFine = MyStrFn
                    .TempoAccettazione = MyStr
                    .Ingresso = MyAll.Ingresso
                    .Codice = ""
                    .Utente = MyAll.Utente
                    .TipoAllarme = MyTipoAll
                End With
            End If
            mNumElemento += 1
            ' The key is "K" plus the running number, so mNumElemento must be reset before each fill; a
            ' repeated key would make Add throw.
            MyColl.Add(MyDet, "K" & MyDet.ID)
        End With
    End Sub

    ''' <summary>
    ''' Loads the alarms through cListaStorico with the same date, type and input filters as the
    ''' grid, keeps those the user may see, and sets the report's column labels and summary.
    ''' </summary>
    Private Sub PopolaReport(ByVal MyColl As Collection)
        Dim MyStr As String
        MyStr = ""
        Dim MyDa, MyA As DateTime
        Dim MyDetColl As ModuloAllarmi.cListaStorico
        Dim MyAll As ModuloAllarmi.cAllarme
        Dim MyAdd As String
        Dim MyListaIng As New ConfigurazioneCanali.cListaIngressi, MyIngre As ConfigurazioneCanali.cMainIngresso
        MyAdd = ""

        If IsDate(Trim(tbDa.Text)) Then
            MyDa = CDate(Trim(tbDa.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If
        If IsDate(Trim(tbA.Text)) Then
            MyA = CDate(Trim(tbA.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If

        MyDetColl = New ModuloAllarmi.cListaStorico
        ' Translations are applied again so the summary texts and the list's own texts use the
        ' current language.
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
            MyDetColl.UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        MyDetColl.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        MyDetColl.Inizio = MyDa
        MyDetColl.Fine = MyA
        MyDetColl.Allarme = Trim(ddlAll.Text)
        MyDetColl.Ingresso = Trim(ddlIng.Text)
        ' The report follows the grid's current sort, e.g. SortExpression "SA_TipoAll" ascending
        ' gives " Order By SA_TipoAll asc"; with no sort set it matches the grid's newest-first
        ' order.
        If GridView1.SortExpression <> "" Then
            MyAdd = " Order By " & GridView1.SortExpression
            If GridView1.SortDirection = SortDirection.Ascending Then
                MyAdd = MyAdd & " asc"
            Else
                MyAdd = MyAdd & " desc"
            End If
        Else
            MyAdd = " order by SA_DataOra desc"
        End If
        MyDetColl.Sort = MyAdd
        MyDetColl.CaricaDati()
        ' The input list is needed only for the group check below, so it is loaded only when
        ' groups are enabled.
        If MyMaster.MyGlobal.gAbGruppi Then
            MyListaIng.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            MyListaIng.CaricaDati()
        End If
        ' Report rows are numbered from 1; ScriviElementoColl uses mNumElemento before incrementing it.
        mNumElemento = 1
        ' The group rules mirror CaricaDati, so the report holds the same rows as the grid.
        For Each MyAll In MyDetColl.Tipi.Values
            If MyMaster.MyGlobal.gAbGruppi Then
                If MyListaIng.Tipi.ContainsKey(MyAll.Ingresso) Then
                    MyIngre = MyListaIng.Tipi(MyAll.Ingresso)
                    If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIngre.Gruppi) Then
                        ScriviElementoColl(MyAll, MyColl)
                    End If
                ElseIf MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And MyMaster.MyGlobal.gUtente.ForzaGruppo = False Then
                    ' An input no longer configured is listed by the grid only for a group "1" user
                    ' not forced to a group, who gets no input filter (see CaricaDati); so here too.
                    ScriviElementoColl(MyAll, MyColl)
                End If
            Else
                ScriviElementoColl(MyAll, MyColl)
            End If
        Next
        ' Campo1 gets the ID column label and Campo2 to Campo8 get the headers of grid columns 0
        ' to 6 (e.g. i = 0 fills Campo2); each text is wrapped as a quoted report string with
        ' inner quotes doubled.
        MyRep.DataDefinition.FormulaFields("Campo1").Text = "'" & mRepIdCol.Replace("'", "''") & "'"
        Dim i As Integer
        For i = 0 To 6
            MyRep.DataDefinition.FormulaFields("Campo" & (i + 2)).Text = "'" & GridView1.Columns(i).HeaderText.Replace("'", "''") & "'"
        Next i
        ' The report comments repeat the chosen range, input and alarm filters.
        MyRep.SummaryInfo.ReportComments = _
            mDal & Format(MyDetColl.Inizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") _
            & mAl & Format(MyDetColl.Fine, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") _
            & mIngresso & MyDetColl.Ingresso _
            & mAllarme & MyDetColl.Allarme
        ' The author carries the user's name only when user management is enabled; otherwise it
        ' holds just the prefix.
        If MyMaster.MyGlobal.gAbUtenti Then
            If Not MyMaster.MyGlobal.gUtente Is Nothing Then
                MyStr = MyMaster.MyGlobal.gUtente.Nome
            End If
        End If
        MyRep.SummaryInfo.ReportAuthor = mUser & MyStr
        MyRep.SummaryInfo.ReportTitle = mRepTitle
    End Sub

    ''' <summary>
    ''' Called from the search button; the SELECT is rebuilt elsewhere, so all this does is return
    ''' the grid to its first page.
    ''' </summary>
    Private Sub Cerca()
        If mCerca Then Exit Sub
        mCerca = True
        ' A new search starts from the first page of the results.
        If GridView1.PageCount > 0 Then
            GridView1.PageIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills the input dropdown with the "all" item and then the input IDs, restricted to the
    ''' user's groups when groups are enabled; mIngressi must already be loaded.
    ''' </summary>
    Private Function CaricaListaIngressi() As Boolean
        CaricaListaIngressi = True
        ddlIng.Items.Clear()
        ddlIng.Items.Add(mTutti)
        If MyMaster.MyGlobal.gAbGruppi Then
            For Each p As ConfigurazioneCanali.cMainIngresso In mIngressi.Tipi.Values
                If MyMaster.MyGlobal.gUtente.AppartieneForza(p.Gruppi) Then
                    ddlIng.Items.Add(p.ID)
                End If
            Next
        Else
            For Each p As ConfigurazioneCanali.cMainIngresso In mIngressi.Tipi.Values
                ddlIng.Items.Add(p.ID)
            Next
        End If
    End Function

    Protected Sub tbDa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDa.TextChanged

    End Sub

    Protected Sub tbA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbA.TextChanged

    End Sub

    ''' <summary>
    ''' Runs before any Load handler, so MyMaster, the translated texts and the column formats are
    ''' ready when the filters and query are built.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = CType(Master, MasterPopup)
        ' Traduzione
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        ' Columns 0, 3 and 4 get the configured date format with seconds.
        CType(Me.GridView1.Columns(0), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
        CType(Me.GridView1.Columns(3), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
        CType(Me.GridView1.Columns(4), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        Esporta()
    End Sub

    ''' <summary>
    ''' Makes each row's button in cell 8 open the notes popup with that row's date, alarm type and
    ''' input.
    ''' </summary>
    Protected Sub GridView1_DataBound(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.DataBound
        Dim i As Integer = 0
        For Each gvr As GridViewRow In GridView1.Rows
            Dim btn As ImageButton = DirectCast(gvr.Cells(8).Controls(1), ImageButton)
            ' Cell 0's text is parsed back as a date and sent as ddMMyyHHmmss, so the format set
            ' in Page_Init must be one the current culture can read; the input is HTML-decoded
            ' before URL-encoding because the cell holds encoded text.
            btn.OnClientClick = "window.open('NoteAllarmiView.aspx?Date=" & CType(gvr.Cells(0).Text, Date).ToString("ddMMyyHHmmss") & "&Alarm=" & gvr.Cells(2).Text & "&Input=" & Server.UrlEncode(Server.HtmlDecode(gvr.Cells(1).Text)) & "','','width=550, height=200, resizable=yes, scrollbars=yes');"
            i += 1
        Next
    End Sub

    Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.PreRender
        ToolTipRighe()
    End Sub

    ''' <summary>
    ''' Puts tooltips on the rows: type "C" rows get their note on cell 6, and known inputs get
    ''' their description on cell 1.
    ''' </summary>
    Private Sub ToolTipRighe()
        '===============================================
        'Trovo la collection delle note nascosta per usarla poi come mappa
        '===============================================
        Dim myStr As String = ""
        Dim listaMyStr As New List(Of String)
        Dim i As Integer = 0
        Dim ingresso As ConfigurazioneCanali.cMainIngresso


        ' The notes live in column 7, which is visible only while they are read.
        GridView1.Columns(7).Visible = True 'rendo visibile la colonna temporaneamente
        ' The first pass collects the notes of the "C" rows in grid order.
        For Each row As GridViewRow In GridView1.Rows
            If row.Cells(2).Text = "C" Then
                myStr = ""
                ' An empty bound cell holds "&nbsp;", which becomes an empty tooltip.
                If Not row.Cells(7).Text = "&nbsp;" Then
                    myStr = row.Cells(7).Text
                End If
                listaMyStr.Add(myStr)
            End If
        Next

        GridView1.Columns(7).Visible = False 'la nascondo


        '=========================================================================
        'Utilizzo la lista di stringhe come mappa, in base all'indice da noi creato
        '=========================================================================
        For Each row As GridViewRow In GridView1.Rows
            If row.Cells(2).Text = "C" Then
                row.Cells(6).ToolTip = listaMyStr(i)
                i += 1
            End If
            ' Input IDs not in the current configuration keep no tooltip.
            If mIngressi.Tipi.Contains(row.Cells(1).Text) Then
                ingresso = mIngressi.Tipi(row.Cells(1).Text)
                row.Cells(1).ToolTip = ingresso.Descrizione
            End If
        Next

    End Sub

    ' Traduzione
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Entries change only when the "StoricoAllarmi" section is found; each lookup is given the
        ' current value as its second argument.
        With Lang
            If .SetSection("StoricoAllarmi") Then
                mTutti = .CercaVoce("Tutti", mTutti)
                mInInv = .CercaVoce("InInv", mInInv)
                mFineInv = .CercaVoce("FineInv", mFineInv)
                mRepFileName = .CercaVoce("RepFileName", mRepFileName)
                mErrExp = .CercaVoce("ErrExp", mErrExp)
                mDal = .CercaVoce("Dal", mDal)
                mAl = .CercaVoce("Al", mAl)
                mIngresso = .CercaVoce("Ingresso", mIngresso)
                mAllarme = .CercaVoce("Allarme", mAllarme)
                mUser = .CercaVoce("User", mUser)
                mRepTitle = .CercaVoce("RepTitle", mRepTitle)
                mRepIdCol = .CercaVoce("RepIdCol", mRepIdCol)
                Label1.Text = .CercaVoce("label1", Label1.Text)
                Label2.Text = .CercaVoce("label2", Label2.Text)
                Label3.Text = .CercaVoce("label3", Label3.Text)
                Label4.Text = .CercaVoce("label4", Label4.Text)
                label5.Text = .CercaVoce("label5", label5.Text)
                Title = .CercaVoce("Title", Title)
                bCerca.ToolTip = .CercaVoce("bCerca", bCerca.ToolTip)
                bEsporta.ToolTip = .CercaVoce("bEsporta", bEsporta.ToolTip)
                Dim i As Integer
                ' Headers of columns 0 to 6 use keys dgwStoricoCol1 to dgwStoricoCol7 and column 8
                ' uses dgwStoricoCol9; the hidden notes column 7 is not translated.
                For i = 0 To 6
                    GridView1.Columns(i).HeaderText = .CercaVoce("dgwStoricoCol" & (i + 1), GridView1.Columns(i).HeaderText)
                Next
                GridView1.Columns(8).HeaderText = .CercaVoce("dgwStoricoCol9", GridView1.Columns(8).HeaderText)

            End If
        End With
    End Sub
End Class
