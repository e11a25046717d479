' Shows the event log between two date-times in a paged grid and exports the same range as a
' report file. Page_Init takes the master page, applies the language and sets the grid date
' format. SqlDataSource1_Load then rebuilds the grid query from the two text boxes on every
' request. Search only resets the grid to its first page; the export path builds the rows itself
' through its own query. All rows are collected into a keyed collection, which becomes the
' report's data source, and the report is written to the response.
Imports ClassiBase
Imports ClassiGen

Partial Public Class LogEventi
    Inherits System.Web.UI.Page
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Assigned in Page_Init; every later handler reaches the date format, connection string and
    ''' message display through it.
    ''' </summary>
    Private MyMaster As MasterPopup

    ''' <summary>
    ''' Guard so Cerca runs at most once per request, because a new page object is created for each
    ''' request.
    ''' </summary>
    Private mCerca As Boolean = False
    ''' <summary>
    ''' Created in Esporta before PopolaReport runs, since PopolaReport writes the report's formula
    ''' fields and summary.
    ''' </summary>
    Private MyRep As CrystalDecisions.CrystalReports.Engine.ReportDocument
    ''' <summary>
    ''' Counter for collection keys; PopolaReport resets it to 1, so keys start at K1.
    ''' </summary>
    Private mNumElemento As Integer = 0
    ''' <summary>
    ''' Default Italian texts; UpdateLanguage replaces them when the language file has a LogEventi
    ''' section.
    ''' </summary>
    Private mInInv As String = "Data di Inizio non valida!"
    Private mFineInv As String = "Data di Fine non valida!"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mUser As String = "UTENTE: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Log Eventi"

    ''' <summary>
    ''' Runs on every request, so the grid query always follows the current text box values.
    ''' </summary>
    Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles SqlDataSource1.Load
        If Not Page.IsPostBack Then

            ' These item texts must match the Case labels in Esporta.
            ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            ddlEsporta.Items.Add("Word")
            ddlEsporta.Items.Add("PDF")
            ddlEsporta.Items.Add("RTF")

            Dim mSeparator As String
            mSeparator = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator

            ' Default range is the last 24 hours up to now.
            tbDa.Text = Now.AddDays(-1).ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            tbA.Text = Now.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")

            ' Because member access binds before concatenation, only the time part " HH:mm:ss"
            ' gets the culture's time separator; the date format is used as given.
            CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mSeparator)
            CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mSeparator)
        End If

        ' The connection string is set on every request, not only the first, because it is not
        ' kept between requests.
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub
    ''' <summary>
    ''' Builds the grid SELECT from the two text boxes; on an invalid date it shows a message and
    ''' leaves the previous SelectCommand in place.
    ''' </summary>
    Private Sub CaricaDati()

        Dim Ok As Boolean = True
        Dim mDataFine, mDataIni As Date
        Dim mFine As String
        Dim mIni As String

        Dim selstr As String

        If IsDate(Trim(tbDa.Text)) Then
            mDataIni = Trim(tbDa.Text)
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If

        If IsDate(Trim(tbA.Text)) Then
            mDataFine = Trim(tbA.Text)
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If
        ' The custom ":" follows the culture's time separator, so a culture that uses "." is
        ' mapped back to ":". The literal is in year-day-month order, the same as in PopolaReport,
        ' so the grid and the export select the same range.
        mIni = mDataIni.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        mFine = mDataFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        '/* Log is a reserved word on some versions of db */
        selstr = " where LG_Tempo>='" & mIni & "' and LG_Tempo<='" & mFine & "' "
        SqlDataSource1.SelectCommand = "SELECT [LG_Tempo], [LG_Msg] from [Log] " & selstr & " ORDER BY [LG_Tempo] DESC"
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Must run before SqlDataSource1_Load, which uses MyMaster.
        MyMaster = CType(Master, MasterPopup)

        If Not Me.MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(Me.MyMaster.MyGlobal.mLang)
        End If

        ' Column 0 holds LG_Tempo; the format pairs the configured date format with a 24-hour
        ' time.
        CType(Me.GridView1.Columns(0), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"

    End Sub
    Protected Sub bCerca_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bCerca.Click
        Cerca()
    End Sub

    ''' <summary>
    ''' Does not query by itself: moving to page 0 makes the grid, already re-queried in
    ''' SqlDataSource1_Load, show the new range from its first row.
    ''' </summary>
    Private Sub Cerca()

        If mCerca Then
            Exit Sub
        End If
        mCerca = True

        If GridView1.PageCount > 0 Then GridView1.PageIndex = 0

    End Sub

    Protected Sub tbDa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDa.TextChanged
    End Sub

    Protected Sub tbA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbA.TextChanged
    End Sub

    Protected Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        Esporta()
    End Sub
    ''' <summary>
    ''' Order matters: the report object must exist before PopolaReport fills it, and the data
    ''' source is set only after the collection is full.
    ''' </summary>
    Public Sub Esporta()

        Dim mCollLog As New Collection
        Dim mEsporta As New cEsporta

        Try
            MyRep = New ClassiGen.crLog
            PopolaReport(mCollLog)
            MyRep.SetDataSource(mCollLog)

            ' Text that matches none of the cases leaves TipoEsporta at its default.
            Select Case ddlEsporta.Text
                Case "Excel"
                    mEsporta.TipoEsporta = cEsporta.TIPO_ESPORTA.EXCEL
                Case "Word"
                    mEsporta.TipoEsporta = cEsporta.TIPO_ESPORTA.WORD
                Case "PDF"
                    mEsporta.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
                Case "RTF"
                    mEsporta.TipoEsporta = cEsporta.TIPO_ESPORTA.RTF
            End Select

            mEsporta.MyReportDocument = MyRep
            mEsporta.FileName = "Log"
        Catch ex As Exception
            ' Errors rethrown by PopolaReport, such as a failed connection or query, end here, so
            ' nothing is written to the response.
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & ex.Message)
            Exit Sub
        End Try

        ' EsportaWeb writes the file to the response; on failure it returns False and explains why
        ' in ExMessage.
        If Not mEsporta.EsportaWeb(Response) Then
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & mEsporta.ExMessage)
        End If

    End Sub
    ''' <summary>
    ''' Adds the row under a unique key; with three rows the keys are K1, K2, K3 and the counter
    ''' ends at 4.
    ''' </summary>
    Private Sub ScriviElementoColl(ByVal MyAll As cLogStampa, ByVal MyColl As Collection)
        MyColl.Add(MyAll, "K" & mNumElemento)
        mNumElemento = mNumElemento + 1
    End Sub
    ''' <summary>
    ''' Reads the same date range as CaricaDati but uses its own adapter, so the report holds every
    ''' row and not just the visible grid page.
    ''' </summary>
    Private Sub PopolaReport(ByVal MyColl As Collection)

        Dim mDataFine, mDataIni As Date
        Dim mFine As String
        Dim mIni As String
        Dim mOrderString As String = ""
        Dim mCond As String = ""

        If IsDate(Trim(tbDa.Text)) Then
            mDataIni = Trim(tbDa.Text)
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If

        If IsDate(Trim(tbA.Text)) Then
            mDataFine = Trim(tbA.Text)
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If


        ' Follows the grid's current sort so the report order matches the screen; with no sort it
        ' uses the grid's default, newest first.
        If GridView1.SortExpression <> "" Then

            mOrderString = " Order By " & GridView1.SortExpression

            If GridView1.SortDirection = System.Web.UI.WebControls.SortDirection.Ascending Then
                mOrderString = mOrderString & " asc"
            Else
                mOrderString = mOrderString & " desc"
            End If
        Else
            mOrderString = " order by LG_Tempo desc"
        End If

        mNumElemento = 1

        Using MyCon As New System.Data.SqlClient.SqlConnection(MyMaster.MyGlobal.gConnStrConf)

            Dim MyDa As SqlClient.SqlDataAdapter
            Dim MyDs As DataSet
            Dim MySql As String
            Dim MyRow As DataRow
            Dim MyItem As cLogStampa

            'apro la connessione.
            Try
                MyCon.Open()
            Catch ex As Exception
                ' If the connection fails, the error is passed on to the caller.
                Throw
            End Try

            Try
                mIni = mDataIni.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                mFine = mDataFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                MyDs = New DataSet

                MySql = "SELECT * FROM Log where LG_Tempo >= '" & mIni & "' and LG_Tempo<= ' " & mFine & "' " & mOrderString

                'crea l'Adapter.
                MyDa = New SqlClient.SqlDataAdapter(MySql, MyCon)
                MyDa.Fill(MyDs, "Log")
                ' Each row becomes a cLogStampa with the time formatted like the grid and the
                ' message trimmed.
                For Each MyRow In MyDs.Tables("Log").Rows

                    MyItem = New cLogStampa

                    MyItem.Tempo = CDate(MyRow.Item("LG_Tempo")).ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    MyItem.Evento = MyRow.Item("LG_Msg").ToString.Trim
                    ScriviElementoColl(MyItem, MyColl)
                Next

            Catch ex As Exception
                ' An error is passed on to the caller, so no partial report is exported.
                Throw
            End Try
        End Using

        ' Formula text must be a quoted string literal, so single quotes in the header are
        ' doubled; a header such as Dell'evento becomes 'Dell''evento'.
        MyRep.DataDefinition.FormulaFields("Tempo").Text = "'" & Me.GridView1.Columns(0).HeaderText.Replace("'", "''") & "'"
        MyRep.DataDefinition.FormulaFields("Evento").Text = "'" & Me.GridView1.Columns(1).HeaderText.Replace("'", "''") & "'"
        ' The report comment names the range, for example "Dal <start> al <end>", using the
        ' display date format.
        MyRep.SummaryInfo.ReportComments = mDal & mDataIni.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") & mAl & mDataFine.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
        MyRep.SummaryInfo.ReportTitle = mRepTitle

    End Sub
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage

        ' If the section is missing, nothing changes and the default texts stay.
        If Not Lang.SetSection("LogEventi") Then
        Else
            mInInv = Lang.CercaVoce("InInv", mInInv)
            mFineInv = Lang.CercaVoce("FineInv", mFineInv)
            mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
            mDal = Lang.CercaVoce("Dal", mDal)
            mAl = Lang.CercaVoce("Al", mAl)
            mUser = Lang.CercaVoce("User", mUser)
            mRepTitle = Lang.CercaVoce("RepTitle", mRepTitle)
            Label1.Text = Lang.CercaVoce("Label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("Label2", Label2.Text)
            Label3.Text = Lang.CercaVoce("Label3", Label3.Text)
            Title = Lang.CercaVoce("Title", Title)
            bCerca.ToolTip = Lang.CercaVoce("bCerca", bCerca.ToolTip)
            bEsporta.ToolTip = Lang.CercaVoce("bEsporta", bEsporta.ToolTip)

            ' Grid headers use keys dgwEventiCol1 and dgwEventiCol2; each lookup passes the
            ' current header as its second argument.
            For i As Integer = 0 To 1
                GridView1.Columns(i).HeaderText = Lang.CercaVoce("dgwEventiCol" & (i + 1), GridView1.Columns(i).HeaderText)
            Next
        End If
    End Sub

End Class
