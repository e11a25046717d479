#Region "Imports"

Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports ClassiBase
Imports GestioneUtenti
Imports ConfigurazioneCanali
Imports ManutenzioneSonde
Imports ModuloGestioneComandi

#End Region

''' <summary>
''' Page that lists, registers and exports maintenance interventions on input and output channels.
''' On every load SqlDataSource1_Load calls CaricaDati, which rebuilds the grid query from the
''' search filters. The grid then binds, DataBound writes the note-popup links, and PreRender turns
''' numeric codes into names. Registering sends a command through cComandi and polls its state until
''' it finishes or times out. Exporting reloads the rows through cListaManut and streams a report.
''' When groups are enabled, the user's groups limit the channel IDs offered and queried.
''' </summary>
Public Class InterventiManutenzione
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ILanguage

#Region "Controlli"

    Protected WithEvents bRegInt As System.Web.UI.WebControls.ImageButton
    Protected WithEvents bCerca As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents tbDa As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents tbA As System.Web.UI.WebControls.TextBox
    Protected WithEvents CalendarExtender2 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents UpdatePanel4 As System.Web.UI.UpdatePanel
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlTipoSonda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents label5 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdatePanel2 As System.Web.UI.UpdatePanel
    Protected WithEvents bEsporta As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ddlEsporta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents UpdateProgress1 As System.Web.UI.UpdateProgress
    Protected WithEvents CalendarExtender1 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents GridView1 As System.Web.UI.WebControls.GridView
    Protected WithEvents pInterventi As System.Web.UI.WebControls.Panel
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents SqlDataSource1 As System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents tbDaInt As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton6 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents tbAInt As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton7 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlInt As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlTipoInt As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlIDInt As System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label12 As System.Web.UI.WebControls.Label
    Protected WithEvents tbValCal As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents Label13 As System.Web.UI.WebControls.Label
    Protected WithEvents tbNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents cbAltCal As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CalendarExtender3 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents CalendarExtender4 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents UpdatePanel3 As System.Web.UI.UpdatePanel
    Protected WithEvents bOkPar As System.Web.UI.WebControls.Button
    Protected WithEvents bCancelPar As System.Web.UI.WebControls.Button
    Protected WithEvents bOkParFitt As System.Web.UI.WebControls.Button
    Protected WithEvents pCambiaStato As System.Web.UI.WebControls.Panel
    Protected WithEvents ModalPopupExtender1 As AjaxControlToolkit.ModalPopupExtender

#End Region

#Region "Variabili"

    ''' <summary>
    ''' Master page of type MasterPopup, taken in Page_Init. Its MyGlobal supplies the connection
    ''' string, date format, current user, permission flags and the message display used throughout
    ''' the page.
    ''' </summary>
    Private MyMaster As MasterPopup
    ''' <summary>
    ''' Guard so Cerca runs its body once per request. The page object is rebuilt for each request,
    ''' so the flag starts False on every postback.
    ''' </summary>
    Private mCerca As Boolean
    ''' <summary>
    ''' Input channel list, loaded from the configuration database only when a method needs it: the
    ''' group filter, the ID drop-downs or the report permission check.
    ''' </summary>
    Private mListaIngressi As New cListaIngressi
    ''' <summary>
    ''' Output channel list, loaded on demand in the same way as mListaIngressi.
    ''' </summary>
    Private mListaUscite As New cConfUscite
    ''' <summary>
    ''' Report document created in Esporta and filled by PopolaReport (data source, formula fields,
    ''' summary info) before the export.
    ''' </summary>
    Private MyRep As ReportDocument
    ''' <summary>
    ''' Running key counter for report rows. PopolaReport sets it to 1 and ScriviElementoColl adds
    ''' one after each row, giving keys K1, K2 and so on.
    ''' </summary>
    Private mNumElemento As Integer = 0
    ''' <summary>
    ''' Text of the "all" entry in the filter drop-downs. CaricaDati and PopolaReport compare the
    ''' drop-down text with it, so it must stay identical to the item added in SqlDataSource1_Load.
    ''' UpdateLanguage may replace it, together with the messages below.
    ''' </summary>
    Private mTutti As String = "TUTTI"
    Private mInInv As String = "Data di Inizio non valida!"
    Private mFineInv As String = "Data di Fine non valida!"
    Private mNoData As String = "La Data/Ora di Inizio deve essere minore della Data/Ora di Fine"
    Private mDataFine As String = "La Data/Ora di Fine non può essere maggiore di quella attuale"
    Private mIDNull As String = "L'ID dell'Ingresso/Uscita non può essere nullo"
    Private mValCalNull As String = "Il campo Validità Calibrazione deve essere un numero"
    Private mErrComm As String = "Errore nell'esecuzione del comando"
    Private mCommNonEs As String = "Comando non eseguito"

    ''' <summary>
    ''' Pieces of the report summary text and the export file name, all replaceable through
    ''' UpdateLanguage.
    ''' </summary>
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mFileStr As String = "InterventiManutenzione"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mTipoStr As String = ", tipo sonda: "
    Private mIDStr As String = ", ID: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Interventi Manutenzione"
    Private mUtenteStr As String = "UTENTE: "

#End Region

#Region "Page Init"

    ''' <summary>
    ''' Runs before Load. It applies the language first, so the translated "all" text and messages
    ''' exist before SqlDataSource1_Load fills the drop-downs.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = Master
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            ' Also sets the translated grid headers, which PopolaReport later copies into the
            ' report labels.
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        'Formattazione date
        CType(GridView1.Columns(0), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
        ' Columns 0 and 1 are the start and end times. They use the site date format with a
        ' 24-hour time part.
        CType(GridView1.Columns(1), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    End Sub

#End Region

#Region "Page Load"

    ''' <summary>
    ''' Controls access to the page and sets up the register button on the first request only. Later
    ''' postbacks keep its enabled state through view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With maintenance turned off globally, the page is never shown. Redirect with True ends
        ' the request at once.
        If MyMaster.MyGlobal.gManutenzione Then
            If Not IsPostBack Then
                If MyMaster.MyGlobal.gAbUtenti Then
                    ' With user management on, only levels above operator may register. With it
                    ' off, everyone may.
                    If (MyMaster.MyGlobal.gUtente.Livello > cUtente.LIVELLO_UTENTE.LU_OPERATORE) Then
                        bRegInt.Enabled = True
                    Else
                        bRegInt.Enabled = False
                    End If
                Else
                    bRegInt.Enabled = True
                End If
            End If
        Else
            Response.Redirect("Login.aspx", True)
        End If
    End Sub

#End Region

#Region "Carica Dati"

    ''' <summary>
    ''' Builds SqlDataSource1.SelectCommand from the current filters. It binds nothing itself: the
    ''' grid binds later in the page cycle with whatever command this leaves. On an invalid date it
    ''' shows a message and returns, leaving the command unchanged.
    ''' </summary>
    Private Sub CaricaDati()
        Dim DalDT As DateTime
        Dim AlDT As DateTime
        Dim Dal As String
        Dim Al As String
        Dim Where As String = ""
        Dim WhereID As String = ""
        Dim Primo As Boolean = True
        Dim MyIng As cMainIngresso
        Dim MyUsc As cUscita

        If IsDate(Trim(tbDa.Text)) Then
            DalDT = CDate(Trim(tbDa.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If
        If IsDate(Trim(tbA.Text)) Then
            AlDT = CDate(Trim(tbA.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If
        ' The dates are written into the SQL text in year-day-month order. Any "." from a
        ' culture's time separator is turned back into ":" so the time part always uses colons.
        Dal = Format(DalDT, "yyyy-dd-MM HH:mm:ss")
        Dal = Dal.Replace(".", ":")
        Al = Format(AlDT, "yyyy-dd-MM HH:mm:ss")
        Al = Al.Replace(".", ":")
        ' Selects interventions that overlap the range, not only those inside it. A job that ends
        ' after the range starts and begins before the range ends is included.
        Where = " where IM_TempoFine>='" & Dal & "' and IM_TempoInizio<='" & Al & "' "
        'Tipo Sonda
        If ddlTipoSonda.Text.Trim <> mTutti Then
            Where &= " and IM_TipoSonda=" & (ddlTipoSonda.SelectedIndex - 1) & " "
        End If
        ' Cleared on every call, so the @IM_ID parameter exists only when a single ID is chosen
        ' below.
        SqlDataSource1.SelectParameters.Clear()
        'ID
        If ddlID.Text.Trim = mTutti Then
            ' With "all" IDs and groups enabled, users who are not in group "1", or who are forced
            ' to a group, get an explicit list of permitted IDs. Others get no ID filter.
            If MyMaster.MyGlobal.gAbGruppi AndAlso Not (MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo) Then
                'Non è amministratore
                mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaIngressi.CaricaDati()

                ' Primo is shared by the input and output loops, so the first permitted channel of
                ' either kind opens the parenthesis. For example, channels A and B give " and
                ' (IM_ID='A' or IM_ID='B')".
                For Each MyIng In mListaIngressi.Tipi.Values()
                    If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIng.Gruppi) Then
                        If Primo Then
                            Primo = False
                            WhereID = " and (IM_ID='" & MyIng.ID & "'"
                        Else
                            WhereID &= " or IM_ID='" & MyIng.ID & "'"
                        End If
                    End If
                Next

                mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaUscite.CaricaDati()

                For Each MyUsc In mListaUscite.Tipi.Values()
                    If MyMaster.MyGlobal.gUtente.AppartieneForza(MyUsc.Gruppi) Then
                        If Primo Then
                            Primo = False
                            WhereID = " and (IM_ID='" & MyUsc.ID & "'"
                        Else
                            WhereID &= " or IM_ID='" & MyUsc.ID & "'"
                        End If
                    End If
                Next
                ' With no permitted channel, the clause compares IM_ID to an empty string instead
                ' of dropping the ID filter.
                If WhereID = "" Then
                    WhereID = " and IM_ID=''"
                Else
                    WhereID &= ")"
                End If
            End If
        Else
            ' A single chosen ID is passed as a parameter, not concatenated into the SQL.
            WhereID = " and IM_ID=@IM_ID "
            SqlDataSource1.SelectParameters.Add("IM_ID", ddlID.Text.Trim)
        End If

        ' The join with Utenti supplies the user name. Column order matters: the grid and
        ' ColoraRighe read cells by position (0 start, 1 end, 2 probe type, 3 ID, 4 intervention
        ' type, 8 notes).
        SqlDataSource1.SelectCommand = "SELECT [IM_TempoInizio],[IM_TempoFine],[IM_TipoSonda],[IM_ID],IM_TipoIntervento,IM_CalibrazioneAlterata,IM_ValiditaCalibrazione,US_Nome,IM_Note " & _
                                       "FROM InterventiManutenzione inner join Utenti on IM_Utente=US_ID " & _
                                       Where & _
                                       WhereID & _
                                       "order by [IM_TempoInizio] desc"

    End Sub

#End Region

#Region "SqlDataSource1"

    ''' <summary>
    ''' On the first request, fills every drop-down and sets the default dates. On every request,
    ''' sets the connection string and calls CaricaDati, so the select command matches the filters
    ''' posted in that request before the grid binds.
    ''' </summary>
    Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles SqlDataSource1.Load
        Dim DataTxt As String
        If Not IsPostBack Then
            ddlTipoSonda.Items.Clear()
            ddlTipoSonda.Items.Add(mTutti)
            ' ddlTipoSonda has "all" at index 0, followed by the probe types in array order. The
            ' index arithmetic in CaricaDati and ddlTipoSonda_SelectedIndexChanged relies on this.
            For i As Integer = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda.Length - 1
                ddlTipoSonda.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(i))
            Next

            ddlID.Items.Clear()
            ddlID.Items.Add(mTutti)

            ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            ddlEsporta.Items.Add("Word")
            ddlEsporta.Items.Add("PDF")
            ddlEsporta.Items.Add("RTF")

            ' The default search window is the past year up to now.
            tbDa.Text = Format(Now.AddYears(-1), MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            tbA.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")

            DataTxt = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator
            ' Replace applies only to the " HH:mm:ss" literal, so the time separator of the
            ' current UI culture replaces the colons in the time part only, not in mDateFormat.
            CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", DataTxt)
            CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", DataTxt)

            ' Both registration times start at the current time.
            tbDaInt.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            tbAInt.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            CalendarExtender3.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", DataTxt)
            CalendarExtender4.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", DataTxt)

            ddlInt.Items.Clear()
            If MyMaster.MyGlobal.gAbUtenti Then
                ' Levels 2, 3 and 6 see every non-empty intervention type. Level 4 sees types 0, 2
                ' and 4. Level 5 sees types 1 and 3. bOkPar maps the shown index back to the type
                ' code with this same split.
                Select Case MyMaster.MyGlobal.gUtente.Livello
                    Case 2, 3, 6
                        For i As Integer = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento.Length - 1
                            If ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(i) <> "" Then
                                ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(i))
                            End If
                        Next
                    Case 4
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(0))
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(2))
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(4))
                    Case 5
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(1))
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(3))
                End Select
            Else
                For i As Integer = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento.Length - 1
                    If ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(i) <> "" Then
                        ddlInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(i))
                    End If
                Next
            End If

            ' Unlike ddlTipoSonda, this list has no "all" entry, so index 0 is the first probe
            ' type (inputs) and SelTipo and bOkPar use the index directly.
            ddlTipoInt.Items.Clear()
            For i As Integer = 0 To ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda.Length - 1
                ddlTipoInt.Items.Add(ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(i))
            Next

            ddlIDInt.Items.Clear()

            ' Sets up the calibration controls and the ID list for the initial selections.
            SelIntervento()
            SelTipo()
        End If
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub

#End Region

#Region "GridView"

    ''' <summary>
    ''' DataBound runs before PreRender, so cells 2 and 4 still hold numeric codes here and go into
    ''' the URL as numbers. ColoraRighe replaces them with names afterwards.
    ''' </summary>
    Protected Sub GridView1_DataBound(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.DataBound
        Dim i As Integer = 0
        Dim ButtonKey As ImageButton
        For Each riga As GridViewRow In GridView1.Rows
            ButtonKey = CType(riga.Cells(8).Controls(0), Web.UI.WebControls.ImageButton)
            ' The dates are packed as ddMMyyHHmmss. The ID cell holds HTML-encoded text, so it is
            ' decoded and then URL-encoded before it goes into the query string.
            ButtonKey.OnClientClick = "window.open('NoteInterventoView.aspx?BeginDate=" & CDate(riga.Cells(0).Text).ToString("ddMMyyHHmmss") & "&EndDate=" & CDate(riga.Cells(1).Text).ToString("ddMMyyHHmmss") & "&ProbeType=" & riga.Cells(2).Text & "&ID=" & Server.UrlEncode(Server.HtmlDecode(riga.Cells(3).Text)) & "&IntType=" & riga.Cells(4).Text & "','','width=550, height=200, resizable=yes, scrollbars=yes');"
            i += 1
        Next
    End Sub

    Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.PreRender
        ColoraRighe()
    End Sub

    ''' <summary>
    ''' Turns the probe type and intervention type codes into display names and shortens long notes.
    ''' It must run after DataBound, which still needs the numeric codes.
    ''' </summary>
    Private Sub ColoraRighe()
        For Each riga As GridViewRow In GridView1.Rows
            riga.Cells(2).Text = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(CInt(riga.Cells(2).Text))
            riga.Cells(4).Text = ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(CInt(riga.Cells(4).Text))
            ' Text over 10 characters is cut to its first 7 characters plus "...", and the full
            ' text moves into the tooltip. A 25-character note shows as 10 characters.
            If riga.Cells(8).Text.Length > 10 Then
                riga.Cells(8).ToolTip = riga.Cells(8).Text
                riga.Cells(8).Text = riga.Cells(8).Text.Substring(0, 7) & "..."
            End If
        Next
    End Sub

#End Region

#Region "Combo"

    ''' <summary>
    ''' Rebuilds the ID filter for the chosen probe type. Index 0 ("all") offers only "all", index 1
    ''' offers inputs and index 2 offers outputs. With groups on, only channels the user belongs to
    ''' are listed.
    ''' </summary>
    Protected Sub ddlTipoSonda_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlTipoSonda.SelectedIndexChanged
        Dim MyIng As cMainIngresso
        Dim MyUsc As cUscita

        ddlID.Items.Clear()
        ddlID.Items.Add(mTutti)
        Select Case ddlTipoSonda.SelectedIndex
            Case 0
            Case 1
                mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaIngressi.CaricaDati()
                'ID canale
                For Each MyIng In mListaIngressi.Tipi.Values()
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIng.Gruppi) Then
                            ddlID.Items.Add(MyIng.ID)
                        End If
                    Else
                        ddlID.Items.Add(MyIng.ID)
                    End If
                Next

            Case 2
                mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                mListaUscite.CaricaDati()
                'ID canale
                For Each MyUsc In mListaUscite.Tipi.Values()
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyUsc.Gruppi) Then
                            ddlID.Items.Add(MyUsc.ID)
                        End If
                    Else
                        ddlID.Items.Add(MyUsc.ID)
                    End If
                Next

        End Select
        ' "All" is always added first, so the count is at least 1 here and index 0 is selected.
        If ddlID.Items.Count > 0 Then
            ddlID.SelectedIndex = 0
        Else
            ddlID.Text = ""
            ddlID.SelectedIndex = -1
        End If
    End Sub

#End Region

#Region "Cerca"

    ''' <summary>
    ''' Sends the grid back to its first page. The new results come from the select command that
    ''' CaricaDati rebuilt during this request's load.
    ''' </summary>
    Private Sub Cerca()
        If mCerca Then
            Exit Sub
        Else
            mCerca = True
        End If

        If GridView1.PageCount > 0 Then
            GridView1.PageIndex = 0
        End If
    End Sub

    Protected Sub bCerca_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bCerca.Click
        Cerca()
    End Sub

#End Region

#Region "Selezione Intervento"

    ''' <summary>
    ''' Enables the calibration control that fits the chosen intervention. Types 0, 2 and 4 allow
    ''' the altered-calibration check box. Types 1 and 3 require a validity value and clear the
    ''' check box.
    ''' </summary>
    Private Sub SelIntervento()
        If MyMaster.MyGlobal.gAbUtenti Then
            Select Case MyMaster.MyGlobal.gUtente.Livello
                Case 2, 3, 6
                    Select Case ddlInt.SelectedIndex
                        Case 0, 2, 4
                            cbAltCal.Enabled = True
                            tbValCal.Enabled = False
                        Case 1, 3
                            cbAltCal.Enabled = False
                            cbAltCal.Checked = False
                            tbValCal.Enabled = True
                    End Select
                ' Level 4 only lists types 0, 2 and 4 and level 5 only types 1 and 3, so the
                ' setting does not depend on the selected index.
                Case 4
                    cbAltCal.Enabled = True
                    tbValCal.Enabled = False
                Case 5
                    cbAltCal.Enabled = False
                    cbAltCal.Checked = False
                    tbValCal.Enabled = True
            End Select
        Else
            Select Case ddlInt.SelectedIndex
                Case 0, 2, 4
                    cbAltCal.Enabled = True
                    tbValCal.Enabled = False
                Case 1, 3
                    cbAltCal.Enabled = False
                    cbAltCal.Checked = False
                    tbValCal.Enabled = True
            End Select
        End If
    End Sub

    Protected Sub ddlInt_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        SelIntervento()
    End Sub

#End Region

#Region "Seleziona Tipo"

    ''' <summary>
    ''' Fills the registration ID list with inputs (index 0) or outputs (index 1), limited to the
    ''' user's groups when groups are on. With no match the list is empty, which bOkPar rejects.
    ''' </summary>
    Private Sub SelTipo()
        Dim MyIng As cMainIngresso
        Dim MyUsc As cUscita
        ddlIDInt.Items.Clear()
        Select Case ddlTipoInt.SelectedIndex
            Case 0
                If Not mListaIngressi Is Nothing Then
                    mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaIngressi.CaricaDati()
                End If

                For Each MyIng In mListaIngressi.Tipi.Values()
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIng.Gruppi) Then
                            ddlIDInt.Items.Add(MyIng.ID)
                        End If
                    Else
                        ddlIDInt.Items.Add(MyIng.ID)
                    End If
                Next
            Case 1
                If Not mListaUscite Is Nothing Then
                    mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                    mListaUscite.CaricaDati()
                End If

                For Each MyUsc In mListaUscite.Tipi.Values()
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyUsc.Gruppi) Then
                            ddlIDInt.Items.Add(MyUsc.ID)
                        End If
                    Else
                        ddlIDInt.Items.Add(MyUsc.ID)
                    End If
                Next
        End Select
        If ddlIDInt.Items.Count > 0 Then
            ddlIDInt.SelectedIndex = 0
        Else
            ddlIDInt.Text = ""
            ddlIDInt.SelectedIndex = -1
        End If
    End Sub

    Protected Sub ddlTipoInt_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        SelTipo()
    End Sub

#End Region

#Region "Registra Intervento"

    ''' <summary>
    ''' Validates the form, maps the choices to codes, queues a register-intervention command and
    ''' waits for its result.
    ''' </summary>
    Protected Sub bOkPar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bOkPar.Click
        Dim DalDT As DateTime
        Dim AlDT As DateTime
        Dim ID As String
        Dim PresaAttiva As Boolean
        Dim Utente As GestioneUtenti.cUtente
        Dim TipoInt As cManut.TIPO_INTERVENTO
        Dim TipoSonda As ManutenzioneSonde.VariabiliGlobali.TIPO_SONDA
        Dim ValCal As Integer = 0
        Dim Note As String = ""
        PresaAttiva = False
        ' Same permission rule as Page_Load, checked again here because the click can arrive even
        ' with the button disabled on the client.
        If MyMaster.MyGlobal.gAbUtenti AndAlso Not (MyMaster.MyGlobal.gUtente.Livello > cUtente.LIVELLO_UTENTE.LU_OPERATORE) Then
            Exit Sub
        End If
        Try
            If IsDate(tbDaInt.Text) Then
                DalDT = CDate(tbDaInt.Text)
            Else
                MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
                Exit Sub
            End If
            If IsDate(tbAInt.Text) Then
                AlDT = CDate(tbAInt.Text)
                ' An end time up to 30 minutes past the current time is still accepted. The start
                ' time must be strictly before the end time.
                If AlDT >= Now.AddMinutes(30) Then
                    MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mDataFine)
                    Exit Sub
                ElseIf DalDT >= AlDT Then
                    MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mNoData)
                    Exit Sub
                End If
            Else
                MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
                Exit Sub
            End If
            If ddlIDInt.Text = "" Then
                MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mIDNull)
                Exit Sub
            End If
            ' ddlIDInt has no "all" entry, so the selected text is a real channel ID.
            ID = ddlIDInt.SelectedItem.ToString
            TipoSonda = ddlTipoInt.SelectedIndex
            If MyMaster.MyGlobal.gAbUtenti Then
                Select Case MyMaster.MyGlobal.gUtente.Livello
                    Case 2, 3, 6
                        TipoInt = ddlInt.SelectedIndex
                    Case 4
                        ' Level 4 lists types 0, 2 and 4, so shown index 1 is type 2 and index 2
                        ' is type 4. Level 5 lists types 1 and 3 in that order.
                        Select Case ddlInt.SelectedIndex
                            Case 0 'Di Fabbrica
                                TipoInt = 0
                            Case 1 'Aggiornamento Calibrazione
                                TipoInt = 2
                            Case 2 'Fuori Servizio
                                TipoInt = 4
                        End Select
                    Case 5
                        Select Case ddlInt.SelectedIndex
                            Case 0 'Cambio Batterie
                                TipoInt = 1
                            Case 1 'Altro Intervento
                                TipoInt = 3
                        End Select
                End Select
            Else
                TipoInt = ddlInt.SelectedIndex
            End If

            ' Only one of the two calibration inputs counts, matching what SelIntervento enabled.
            ' The other keeps its default (False or 0).
            Select Case TipoInt
                'Di fabbrica, Aggiornamento Calibrazione, Fuori Servizio
                Case 0, 2, 4
                    PresaAttiva = cbAltCal.Checked
                    'Cambio batterie, Altro intervento
                Case 1, 3
                    If IsNumeric(tbValCal.Text) Then
                        ValCal = CInt(tbValCal.Text)
                    Else
                        MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mValCalNull)
                        Exit Sub
                    End If
            End Select

            Note = tbNote.Text.Trim
            ' Notes are trimmed and cut to 500 characters.
            If Note.Length > 500 Then
                Note = Note.Substring(0, 500)
            End If

            Dim mComm As New cComandi
            mComm.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            ' When no user is logged in (user management off), an empty cUtente is sent instead of
            ' Nothing.
            Utente = New GestioneUtenti.cUtente
            If Not MyMaster.MyGlobal.gUtente Is Nothing Then
                Utente = MyMaster.MyGlobal.gUtente
            End If
            ' The position of each value in this array is what the command expects: start, end,
            ' intervention type, probe type, ID, validity, notes, calibration flag, user.
            Dim MyAttr() As Object = {DalDT, AlDT, TipoInt, TipoSonda, ID, ValCal, Note, PresaAttiva, Utente}
            Dim I As Integer
            Dim mStato As Integer
            Dim Ris As Long
            Ris = -1
            ' A negative return means the command could not be queued. Otherwise the value
            ' identifies it for ControllaComando.
            Ris = mComm.InserisciComando(ModuloGestioneComandi.cComando.TIPO_COMANDO.TC_REGISTRA_INTERVENTO, MyAttr)
            If Ris < 0 Then
                'Errore Inserimento comando
                MyMaster.MyGlobal.VisMessMan(Me, mErrComm)
            Else
                I = 0
                mStato = mComm.ControllaComando(Ris)

                While mStato > 0
                    If I > MyMaster.MyGlobal.gShortCommandTimeout Then Exit While
                    System.Threading.Thread.Sleep(1000)
                    I = I + 1
                    mStato = mComm.ControllaComando(Ris)
                End While
                ' Negative means error and 1 means not executed. Any other value, including a
                ' state still pending when the timeout ends, takes the success path.
                Select Case mStato
                    Case Is < 0
                        MyMaster.MyGlobal.VisMessMan(Me, mErrComm)
                        Exit Sub
                    Case 1 'Comando NON eseguito
                        MyMaster.MyGlobal.VisMessMan(Me, mCommNonEs)
                        Exit Sub
                    Case Else 'Comando OK
                        ' Moves the search end time to now so the new intervention falls inside
                        ' the range, then rebuilds the grid query.
                        tbA.Text = Format(Now, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                        CaricaDati()

                End Select

            End If


        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, ex.Message)
        End Try
    End Sub


#End Region

#Region "Esporta"

    Protected Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        Esporta()
    End Sub

    ''' <summary>
    ''' Builds the report, picks the format and streams it through the response. Ok is set only
    ''' after setup succeeds and both search dates are valid, so any failure skips EsportaWeb.
    ''' </summary>
    Public Sub Esporta()
        Dim MyColl As New Collection
        Dim MyExp As New cEsporta
        Dim Ok As Boolean = False

        Try
            MyRep = New crManut

            PopolaReport(MyColl)
            ' The collection filled by PopolaReport becomes the report's data source.
            MyRep.SetDataSource(MyColl)

            'Exporter
            Select Case ddlEsporta.Text
                Case "Excel"
                    MyExp.TipoEsporta = cEsporta.TIPO_ESPORTA.EXCEL
                Case "Word"
                    MyExp.TipoEsporta = cEsporta.TIPO_ESPORTA.WORD
                Case "PDF"
                    MyExp.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
                Case "RTF"
                    MyExp.TipoEsporta = cEsporta.TIPO_ESPORTA.RTF
            End Select

            MyExp.MyReportDocument = MyRep
            MyExp.FileName = mFileStr
            Ok = IsDate(Trim(tbDa.Text)) AndAlso IsDate(Trim(tbA.Text))
        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & ex.Message)
        End Try
        ' EsportaWeb returns False on failure and then leaves the reason in ExMessage.
        If Ok AndAlso Not MyExp.EsportaWeb(Response) Then MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mErrExp & MyExp.ExMessage)
        MyColl.Clear()
    End Sub

    ''' <summary>
    ''' Reloads the interventions with the grid's filters and sort, adds the rows the user may see
    ''' to MyColl, and writes the labels and summary into MyRep. MyRep must already exist.
    ''' </summary>
    Private Sub PopolaReport(ByVal MyColl As Collection)
        Dim DalDT As DateTime
        Dim AlDT As DateTime
        Dim Sort As String = ""
        Dim MyManut As cManut
        Dim Utente As String = ""
        Dim MyLista As cListaManut
        Dim MyIng As cMainIngresso
        Dim MyUsc As cUscita

        If IsDate(Trim(tbDa.Text)) Then
            DalDT = CDate(Trim(tbDa.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mInInv)
            Exit Sub
        End If
        If IsDate(Trim(tbA.Text)) Then
            AlDT = CDate(Trim(tbA.Text))
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, mFineInv)
            Exit Sub
        End If
        MyLista = New cListaManut
        'Lang
        If (Not MyMaster.MyGlobal.mLang Is Nothing) Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
            MyLista.UpdateLanguage(MyMaster.MyGlobal.mLang)
            ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        MyLista.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        MyLista.Inizio = DalDT
        MyLista.Fine = AlDT
        ' -1 means "all" probe types. MyLista.Ingresso may hold the "all" text itself.
        MyLista.TipoSonda = ddlTipoSonda.SelectedIndex - 1
        MyLista.Ingresso = ddlID.Text.Trim

        ' Follows the grid's current sort, with start time descending as the default, so the
        ' report lists rows in the order shown on screen.
        If GridView1.SortExpression <> "" Then
            Sort = " Order By " & GridView1.SortExpression
            If GridView1.SortDirection = WebControls.SortDirection.Ascending Then
                Sort &= " asc"
            Else
                Sort &= " desc"
            End If
        Else
            Sort = " order by IM_TempoInizio desc"
        End If

        MyLista.Sort = Sort
        MyLista.CaricaDati()
        ' The channel lists are needed only for the permission check below.
        If MyMaster.MyGlobal.gAbGruppi Then
            mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaIngressi.CaricaDati()
            mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaUscite.CaricaDati()
        End If
        mNumElemento = 1
        For Each MyManut In MyLista.Tipi.Values
            ' A channel no longer configured is listed by the grid only for a group "1" user not
            ' forced to a group, who gets no ID filter (see CaricaDati); so here too.
            If MyMaster.MyGlobal.gAbGruppi Then
                If MyManut.TipoSonda = 0 Then
                    If mListaIngressi.Tipi.ContainsKey(MyManut.ID) Then
                        MyIng = mListaIngressi.Tipi(MyManut.ID)
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIng.Gruppi) Then
                            ScriviElementoColl(MyManut, MyColl)
                        End If
                    ElseIf MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo Then
                        ScriviElementoColl(MyManut, MyColl)
                    End If
                Else
                    If mListaUscite.Tipi.ContainsKey(MyManut.ID) Then
                        MyUsc = mListaUscite.Tipi(MyManut.ID)
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyUsc.Gruppi) Then
                            ScriviElementoColl(MyManut, MyColl)
                        End If
                    ElseIf MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo Then
                        ScriviElementoColl(MyManut, MyColl)
                    End If
                End If
            Else
                ScriviElementoColl(MyManut, MyColl)
            End If
        Next
        Dim i As Integer
        ' Report fields Campo1 to Campo9 receive grid headers 0 to 8 as quoted formula strings,
        ' with single quotes doubled. A header Tipo d'int becomes 'Tipo d''int:'.
        For i = 0 To 8
            MyRep.DataDefinition.FormulaFields("Campo" & (i + 1)).Text = "'" & GridView1.Columns(i).HeaderText.Replace("'", "''") & ":'"
        Next
        Dim Tipo As String
        Tipo = mTutti
        If MyLista.TipoSonda > -1 Then
            Tipo = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(MyLista.TipoSonda)
        End If
        ' The summary records the period, the probe type name (or "all") and the ID filter.
        MyRep.SummaryInfo.ReportComments = mDal & Format(MyLista.Inizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") & mAl & Format(MyLista.Fine, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss") & mTipoStr & Tipo & mIDStr & MyLista.Ingresso
        If MyMaster.MyGlobal.gAbUtenti Then
            If Not MyMaster.MyGlobal.gUtente Is Nothing Then
                Utente = MyMaster.MyGlobal.gUtente.Nome
            End If
        End If
        MyRep.SummaryInfo.ReportAuthor = mUtenteStr & Utente
        MyRep.SummaryInfo.ReportTitle = mRepTitle
    End Sub

    ''' <summary>
    ''' Converts one intervention into a print row holding formatted dates and names in place of
    ''' codes. It adds the row under key "K" plus mNumElemento; the keys stay unique because each
    ''' call increments the counter.
    ''' </summary>
    Private Sub ScriviElementoColl(ByVal iInterv As cManut, ByVal MyColl As Collection)
        Dim MyElemColl As New cManutStampa
        With MyElemColl
            .TempoInizio = iInterv.TempoInizio.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            .TempoFine = iInterv.TempoFine.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
            .TipoSonda = ManutenzioneSonde.VariabiliGlobali.StringaTipoSonda(iInterv.TipoSonda)
            .ID = iInterv.ID
            .TipoIntervento = ManutenzioneSonde.VariabiliGlobali.StringaTipoIntervento(iInterv.TipoIntervento)
            .CalibrazioneAlterata = ManutenzioneSonde.VariabiliGlobali.SiNo(iInterv.CalibrazioneAlterata)
            .ValiditaCalibrazione = iInterv.ValiditaCalibrazione
            .Utente = iInterv.Utente
            .Note = iInterv.Note
        End With
        MyColl.Add(MyElemColl, "K" & (mNumElemento), Nothing, Nothing)
        mNumElemento += 1
    End Sub

#End Region

#Region "Aggiorna Lingua"

    ''' <summary>
    ''' Each CercaVoce call takes the current text as its fallback, so entries missing from the
    ''' language section keep their existing text. The probe and intervention names are updated even
    ''' if the section is missing.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(Lang)
        If Lang.SetSection("InterventiManutenzione") Then
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mInInv = Lang.CercaVoce("InInv", mInInv)
            mFineInv = Lang.CercaVoce("FineInv", mFineInv)
            mNoData = Lang.CercaVoce("NoData", mNoData)
            mDataFine = Lang.CercaVoce("DataFine", mDataFine)
            mIDNull = Lang.CercaVoce("IDNull", mIDNull)
            mValCalNull = Lang.CercaVoce("ValCalNull", mValCalNull)
            mErrComm = Lang.CercaVoce("ErrComm", mErrComm)
            mCommNonEs = Lang.CercaVoce("CommNonEs", mCommNonEs)
            mFileStr = Lang.CercaVoce("FileStr", mFileStr)
            mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
            mDal = Lang.CercaVoce("Dal", mDal)
            mAl = Lang.CercaVoce("Al", mAl)
            mTipoStr = Lang.CercaVoce("TipoStr", mTipoStr)
            mIDStr = Lang.CercaVoce("IDStr", mIDStr)
            mRepTitle = Lang.CercaVoce("RepTitle", mRepTitle)
            mUtenteStr = Lang.CercaVoce("UtenteStr", mUtenteStr)

            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label2.Text = Lang.CercaVoce("label2", Label2.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)
            Label4.Text = Lang.CercaVoce("label4", Label4.Text)
            label5.Text = Lang.CercaVoce("label5", label5.Text)
            Label6.Text = Lang.CercaVoce("label6", Label6.Text)
            Label7.Text = Lang.CercaVoce("label7", Label7.Text)
            Label8.Text = Lang.CercaVoce("label8", Label8.Text)
            Label9.Text = Lang.CercaVoce("label9", Label9.Text)
            Label10.Text = Lang.CercaVoce("label10", Label10.Text)
            Label11.Text = Lang.CercaVoce("label11", Label11.Text)
            Label12.Text = Lang.CercaVoce("label12", Label12.Text)
            Label13.Text = Lang.CercaVoce("label13", Label13.Text)
            Label14.Text = Lang.CercaVoce("label14", Label14.Text)

            Title = Lang.CercaVoce("Title", Title)

            bRegInt.ToolTip = Lang.CercaVoce("bRegInt", bRegInt.ToolTip)
            pInterventi.GroupingText = Lang.CercaVoce("pInterventi", pInterventi.GroupingText)
            bCerca.ToolTip = Lang.CercaVoce("bCerca", bCerca.ToolTip)
            bEsporta.ToolTip = Lang.CercaVoce("bEsporta", bEsporta.ToolTip)

            ' Headers are looked up as dgwIntManCol1, dgwIntManCol2 and so on, one key per grid
            ' column.
            For i As Integer = 0 To GridView1.Columns.Count - 1
                GridView1.Columns(i).HeaderText = Lang.CercaVoce("dgwIntManCol" & (i + 1), GridView1.Columns(i).HeaderText)
            Next
            cbAltCal.Text = Lang.CercaVoce("cbAltCal", cbAltCal.Text)
        End If
    End Sub

#End Region

End Class
