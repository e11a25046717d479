' Shows the active alarms in a grid, lets the user accept the checked ones, and hands the outcome
' back to the browser through a client callback. SqlDataSource1_Load calls CaricaDati on each
' request, which builds the SELECT and may filter it by the user's input groups. The checked alarm
' IDs are kept in Session("GWChecked"): GridView1_Init reads them, GridView1_OnCheckChanged
' rewrites them, GridView1_DataBound applies them to the rebound rows and bCancella_Click empties
' them. bAccetta_Click queues accept commands, polls the last one and leaves a reply in
' Session("AcceptResult"). The callserver function registered in Page_Load later asks for that
' reply, and RaiseCallbackEvent and GetCallbackResult return it.
Imports System.Threading
Imports WebClasses.MyASP.MyControl
Imports ConfigurazioneCanali
Imports ConfigurazioneCanali.cListaIngressi
Imports ModuloAllarmi
Imports ClassiBase
Imports GestioneUtenti
Imports ModuloGestioneComandi

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Partial Public Class AllarmiAttivi
    Inherits System.Web.UI.UserControl
    Implements ILanguage
    Implements System.Web.UI.WebControls.WebParts.IWebPart
    Implements System.Web.UI.ICallbackEventHandler
    Public callbackStr As String
#Region "Dichiarazioni"

    ''' <summary>
    ''' Reply text made of ";"-prefixed entries (alarm IDs waiting for a note, refusals, error
    ''' texts); bAccetta_Click builds it and the callback pair reloads it from the session.
    ''' </summary>
    Private _result As String
    ''' <summary>
    ''' Inputs loaded in CaricaDati; its Tipi collection is keyed by the text of grid cell 3 and
    ''' feeds both the group filter and the row tooltips.
    ''' </summary>
    Private mIngressi As New cListaIngressi

  Private WithEvents MyMaster As MasterMain

  Private mHeight As Unit
  Private mWidth As Unit

    Private mResult As Integer
    ''' <summary>
    ''' Integer IDs parsed from cell 1 of the checked rows; after GridView1_Init this is the list
    ''' object taken from Session("GWChecked").
    ''' </summary>
    Private mListChecked As New List(Of Integer)

#End Region
#Region "Language"
  Dim mTitle As String = "Allarmi Attivi"
  Dim mCommNonEs As String = "Comando non eseguito"
  Dim mErrComm As String = "Errore nell'esecuzione del comando"
  Dim mNoLevel As String = "Livello insufficiente per accettare l'allarme N. "

#End Region
#Region "GridView1"
  ''' <summary>
  ''' Rebinding recreates the row checkboxes, so the saved selection is applied again here; the
  ''' script below is registered only once per page.
  ''' </summary>
  Protected Sub GridView1_DataBound(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.DataBound
    For Each row As GridViewRow In GridView1.Rows
      ' Assumes the first control in cell 0 is a CheckBox; CType throws for any other control.
      Dim ckh As CheckBox = CType(row.Cells(0).Controls(0), CheckBox)
      If mListChecked.Contains(CInt(row.Cells(1).Text)) Then
        ckh.Checked = True
      End If
    Next

    Dim cs As ClientScriptManager = Page.ClientScript

    If Not cs.IsStartupScriptRegistered("MyRequest") Then
      Dim Request As New System.Text.StringBuilder
      Request.AppendLine("var prm = Sys.WebForms.PageRequestManager.getInstance();")
      Request.AppendLine("prm.add_initializeRequest(InitializeRequest);")
      Request.AppendLine("prm.add_endRequest(EndRequest);")
      Request.AppendLine("var postBackElement;")
      Request.AppendLine("function InitializeRequest(sender, args) {")
      ' A new async postback is cancelled while one is still running; postbacks from the grid or
      ' either button also swap the panel for the progress indicator until EndRequest.
      Request.AppendLine("if (prm.get_isInAsyncPostBack()) {")
      Request.AppendLine("args.set_cancel(true);")
      Request.AppendLine("}")
      Request.AppendLine("postBackElement = args.get_postBackElement();")
      Request.AppendLine("if (postBackElement.id == '" & GridView1.ClientID & "' || ")
      Request.AppendLine("postBackElement.id == '" & bAccetta.ClientID & "' || ")
      Request.AppendLine("postBackElement.id == '" & bCancella.ClientID & "') {")
      Request.AppendLine("$get('" & UpdatePanel1.ClientID & "').style.display = 'none';")
      Request.AppendLine("$get('" & UpdateProgress1.ClientID & "').style.display = 'block';")
      Request.AppendLine("}")
      Request.AppendLine("}")
      Request.AppendLine("function EndRequest(sender, args) {")
      Request.AppendLine("if (postBackElement.id == '" & GridView1.ClientID & "' || ")
      Request.AppendLine("postBackElement.id == '" & bAccetta.ClientID & "' || ")
      Request.AppendLine("postBackElement.id == '" & bCancella.ClientID & "') {")
      Request.AppendLine("$get('" & UpdatePanel1.ClientID & "').style.display = 'block';")
      Request.AppendLine("$get('" & UpdateProgress1.ClientID & "').style.display = 'none';")
      Request.AppendLine("}")
      Request.AppendLine("}")
      cs.RegisterStartupScript(Me.GetType, "MyRequest", Request.ToString, True)
    End If


  End Sub


  ''' <summary>
  ''' Restores the selection from the session before row events and DataBound read mListChecked.
  ''' </summary>
  Protected Sub GridView1_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.Init
    If Not (Session("GWChecked") Is Nothing) Then
      mListChecked = CType(Session("GWChecked"), List(Of Integer))
    End If
  End Sub

  Protected Sub GridView1_OnCheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GridView1.OnCheckChanged
    ' The list is rebuilt from the rows on the current page only, so IDs checked on another grid
    ' page are dropped.
    mListChecked.Clear()
    For Each row As GridViewRow In GridView1.Rows
      Dim ck As CheckBox = CType(row.Cells(0).Controls(0), CheckBox)
      If ck.Checked Then
        mListChecked.Add(CInt(row.Cells(1).Text))
      End If
    Next
    Session("GWChecked") = mListChecked

  End Sub

  Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.PreRender
    ColoraRighe()
  End Sub

  ''' <summary>
  ''' Sets per-row tooltips and background colours after binding; columns 7 and 8 are shown while
  ''' the texts are gathered and hidden again before the second pass.
  ''' </summary>
  Private Sub ColoraRighe()
    Dim Riga As GridViewRow
    Dim riga2 As GridViewRow
    Dim Msg As String = ""
    Dim VMsg As New List(Of String)
    Dim j As Integer = 0

    GridView1.Columns(7).Visible = True
    GridView1.Columns(8).Visible = True

    For Each Riga In GridView1.Rows()
      ' For rows marked "C", the tooltip joins cell 8 and cell 9, e.g. "X" and "Y" give "X, Y",
      ' "X" alone gives "X", and "Y" alone gives ", Y".
      If Riga.Cells(4).Text = "C" Then
        Msg = ""
        ' The grid renders an empty value as "&nbsp;", so this text means no value.
        If Not Riga.Cells(8).Text = "&nbsp;" Then
          Msg = Riga.Cells(8).Text
        End If
        If Not Riga.Cells(9).Text = "&nbsp;" Then
          Msg = Msg & ", " & Riga.Cells(9).Text
        End If
        VMsg.Add(Msg)
      End If
    Next
    GridView1.Columns(7).Visible = False
    GridView1.Columns(8).Visible = False

    For Each riga2 In GridView1.Rows()
      If riga2.Cells(4).Text = "C" Then
        ' VMsg holds one entry per "C" row in row order, so j pairs the nth "C" row with the nth
        ' message.
        If j < VMsg.Count Then
          riga2.Cells(4).ToolTip = VMsg.Item(j)
        End If
        j = j + 1
      End If

      ' Long texts are cut to 7 characters plus "..." with the full text as tooltip, e.g. "Sensore
      ' Nord" (12 chars) becomes "Sensore...".
      If riga2.Cells(10).Text.Length > 10 Then
        riga2.Cells(10).ToolTip = riga2.Cells(10).Text
        riga2.Cells(10).Text = riga2.Cells(10).Text.Substring(0, 7) & "..."


        End If

        If mIngressi.Tipi.Contains(riga2.Cells(3).Text) Then
          Dim ing As cMainIngresso = CType(mIngressi.Tipi.Item(riga2.Cells(3).Text), cMainIngresso)
          riga2.Cells(3).ToolTip = ing.Descrizione
        End If

        ' Cell 6 and cell 5 both empty gives red, only cell 6 empty gives yellow, and a value in
        ' cell 6 gives green whatever cell 5 holds.
        If riga2.Cells(6).Text = "&nbsp;" Then
          If riga2.Cells(5).Text = "&nbsp;" Then
            riga2.BackColor = Color.FromName("#ff5655")
          Else
            riga2.BackColor = Color.FromName("#ffff8f")
          End If
        Else
          riga2.BackColor = Color.FromName("#7ccd70")
        End If

    Next
  End Sub

#End Region

  Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
    ' The hosting page must use MasterMain; otherwise the cast throws and every later MyMaster
    ' access fails.
    MyMaster = CType(Page.Master, MasterMain)
    If Not MyMaster.MyGlobal.mLang Is Nothing Then
      Me.UpdateLanguage(MyMaster.MyGlobal.mLang)
    End If
    ' Columns 1, 4 and 5 use the configured date pattern followed by " HH:mm:ss".
    CType(GridView1.Columns(1), System.Web.UI.WebControls.BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    CType(GridView1.Columns(4), System.Web.UI.WebControls.BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    CType(GridView1.Columns(5), System.Web.UI.WebControls.BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"

  End Sub
  Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Dim cm As ClientScriptManager = Page.ClientScript
    ' callserver(arg, context) starts an ASP.NET client callback to this control, and its reply
    ' goes to the client function ReceiveServerData.
    Dim cbReference As String = cm.GetCallbackEventReference(Me, "arg", "ReceiveServerData", "context")
    Dim script As String = "function callserver(arg,context) {" & cbReference & "}"
    cm.RegisterClientScriptBlock(Me.GetType(), "CallServer", script, True)
  End Sub

  ''' <summary>
  ''' Points the data source and the input list at the configuration database and builds the alarm
  ''' query, joined to Utenti to get the user name.
  ''' </summary>
  Private Sub CaricaDati()
    Dim bCond As Boolean = True
    SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
    mIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
    mIngressi.CaricaDati()
    Dim s As String = "SELECT [AA_IDAllarme], " & _
                        "[AA_DataOra], " & _
                        "[AA_IDIngresso], " & _
                        "[AA_TipoAll], " & _
                        "[AA_DataOraAcc], " & _
                        "[AA_DataOraFine], " & _
                        "[US_Nome], " & _
                        "[AA_Codice], " & _
                        "[AA_Descr], " & _
                        "[AA_Note] " & _
                        "FROM [AllarmiAttivi] " & _
                        "inner join [Utenti] on [AA_Utente]=[US_ID] "
    Dim strCond As String = ""
    If MyMaster.MyGlobal.gAbGruppi Then
      ' The group filter is skipped only for a user in group "1" who does not have ForzaGruppo;
      ' VB's And evaluates both sides.
      If Not (MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo) Then
        For Each curIng As cMainIngresso In mIngressi.Tipi.Values
          If MyMaster.MyGlobal.gUtente.AppartieneForza(curIng.Gruppi) Then
            If bCond Then
              bCond = False
              s = s & "where "
              ' Quotes are doubled inside IDs, so inputs "A" and "B" give "where
              ' [AA_IDIngresso]='A' or [AA_IDIngresso]='B' ORDER BY [AA_IDAllarme]".
              strCond = "[AA_IDIngresso]='" & Replace(curIng.ID, "'", "''") & "'"
            Else
              strCond = strCond & " or [AA_IDIngresso]='" & Replace(curIng.ID, "'", "''") & "'"
            End If
          End If
        Next
        If strCond = "" Then
          ' With no permitted input the query still gets a WHERE clause, on an empty ID, rather
          ' than returning the alarms unfiltered.
          strCond = "where [AA_IDIngresso]=''"
        End If
      End If
    End If
    s = s & strCond & " ORDER BY [AA_IDAllarme]"
    SqlDataSource1.SelectCommand = s

  End Sub
  Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlDataSource1.Load
    ' Rebuilding the query on each load of the data source makes the filter follow the current
    ' user.
    CaricaDati()
  End Sub


#Region "Language"

  ''' <summary>
  ''' Nothing changes unless the "AllarmiAttivi" section exists; each lookup falls back to the
  ''' current text, and mNoLevel is never looked up.
  ''' </summary>
  Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
    If Lang.SetSection("AllarmiAttivi") Then
      mTitle = Lang.CercaVoce("Title", mTitle)
      mCommNonEs = Lang.CercaVoce("CommNonEs", mCommNonEs)
      mErrComm = Lang.CercaVoce("ErrComm", mErrComm)

      Title = mTitle
      bAccetta.Text = Lang.CercaVoce("bAccetta", bAccetta.Text)
      bCancella.Text = Lang.CercaVoce("bCancella", bCancella.Text)

      For i As Integer = 0 To 6
        ' The operator + binds tighter than &, so i = 0 looks up "dgwAttiviCol1"; columns 7 and 8
        ' keep their headers.
        GridView1.Columns(i).HeaderText = Lang.CercaVoce("dgwAttiviCol" & i + 1, GridView1.Columns(i).HeaderText)
      Next
      GridView1.Columns(9).HeaderText = Lang.CercaVoce("dgwAttiviCol10", GridView1.Columns(9).HeaderText)

    End If
  End Sub
#End Region
#Region "I Web Part"
  ''' <summary>
  ''' Every IWebPart property except Title returns an empty string and discards assignments.
  ''' </summary>
  Public Property CatalogIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.CatalogIconImageUrl
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public Property Description() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Description
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public ReadOnly Property Subtitle() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Subtitle
    Get
      Return ""
    End Get
  End Property
  ''' <summary>
  ''' Returns the possibly translated mTitle; assigned values are discarded, which includes the
  ''' assignment in UpdateLanguage.
  ''' </summary>
  Public Property Title() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.Title
    Get
      Return mTitle
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public Property TitleIconImageUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleIconImageUrl
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
    End Set
  End Property
  Public Property TitleUrl() As String Implements System.Web.UI.WebControls.WebParts.IWebPart.TitleUrl
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
    End Set
  End Property

#End Region

  <System.Web.UI.WebControls.WebParts.WebBrowsable(), System.Web.UI.WebControls.WebParts.Personalizable()> _
  Public Property Width() As Unit
    Get
      ' On an exception the getter falls through and returns an empty Unit.
      Try
        Return pAllAtt.Width
      Catch ex As Exception

      End Try
    End Get
    Set(ByVal Value As Unit)
      Try
        mWidth = Value
        ' Width applies to both panels, while Height applies only to pAllAtt.
        pAllAtt.Width = Value
        pCommand.Width = Value
      Catch ex As Exception

      End Try
    End Set
  End Property

  <System.Web.UI.WebControls.WebParts.Personalizable()> _
<System.Web.UI.WebControls.WebParts.WebBrowsable()> _
  Public Property Height() As Unit
    Get
      Try
        Return pAllAtt.Height
      Catch ex As Exception

      End Try
    End Get
    Set(ByVal Value As Unit)
      Try
        ' Pixel heights under 50 become 50 px (30px gives 50px); other units such as 10% pass
        ' unchanged.
        If Value.Value < 50 And Value.Type = UnitType.Pixel Then
          mHeight = 50
        Else
          mHeight = Value
        End If
        pAllAtt.Height = mHeight
      Catch ex As Exception

      End Try
    End Set
  End Property

#Region "GridViewProperties"
  <System.Web.UI.WebControls.WebParts.WebBrowsable()> _
<System.Web.UI.WebControls.WebParts.Personalizable()> _
  Property AllowPaging() As Boolean
    Get
      Try
        Return GridView1.AllowPaging
      Catch ex As Exception
        ' Reports paging as on if the grid cannot be read; the PageSize getter below returns 0 in
        ' the same case.
        Return True
      End Try
    End Get
    Set(ByVal value As Boolean)
      Try
        GridView1.AllowPaging = value
      Catch ex As Exception

      End Try
    End Set
  End Property

  <System.Web.UI.WebControls.WebParts.WebBrowsable()> _
<System.Web.UI.WebControls.WebParts.Personalizable()> _
  Public Property PageSize() As Integer
    Get
      Try
        Return GridView1.PageSize
      Catch ex As Exception

      End Try
    End Get
    Set(ByVal value As Integer)
      Try
        GridView1.PageSize = value
      Catch ex As Exception

      End Try
    End Set
  End Property
#End Region
#Region "I Web Part"
  Public Sub MyStop()
  End Sub

  Public Sub MyStart()
  End Sub
#End Region

  Protected Sub GridView1_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles GridView1.RowCommand
  End Sub

  Protected Sub MyMaster_TickTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyMaster.TickTimer
    ' On each master timer tick the panel is re-rendered in that postback's response, so the grid
    ' shows current alarms.
    UpdatePanel1.Update()
  End Sub

  Protected Sub GridView1_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.Unload
  End Sub

#Region "Comandi"
  ''' <summary>
  ''' Acts only on checked rows whose cell 5 is empty; the IDs of alarms needing a note and any
  ''' refusals go into the reply for the browser.
  ''' </summary>
  Protected Sub bAccetta_Click(ByVal sender As Object, ByVal e As EventArgs)
    If Not MyMaster Is Nothing Then
      _result = ""
      Dim bEseguito As Boolean = False
      Dim mGC As New cComandi
      mGC.ConnectionString = MyMaster.MyGlobal.gConnStrConf
      Dim mGA As New cGestioneAllarmi
      mGA.ConnectionString = MyMaster.MyGlobal.gConnStrConf
      mGA.CaricaDati()
      Dim mUt As New cUtente
      If Not MyMaster.MyGlobal.gUtente Is Nothing Then
        mUt = MyMaster.MyGlobal.gUtente
      End If
      ' ID becomes -1 before each insert and then takes the returned command ID, so after the loop
      ' only the last insert decides the error branch and which command is polled.
      Dim ID As Long = 0
      For Each Riga As GridViewRow In GridView1.Rows()
        Dim ck As CheckBox = CType(Riga.Cells(0).Controls(0), CheckBox)
        If ck.Checked Then
          If Riga.Cells(5).Text = "&nbsp;" Then
            Dim bNote As Boolean = False
            ' As on the desktop: an alarm that needs no note gets an accept command at once; one whose
            ' criticality asks for a note has its ID added to the reply, so the browser opens
            ' Note.aspx for it; without the level to accept, a refusal is added.
            Select Case mGA.ControllaNotaAcc(Riga.Cells(3).Text, Riga.Cells(4).Text, mUt)
              Case ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOACC 'livello insufficiente per accettare
                bNote = False
                _result &= ";" & mNoLevel & Riga.Cells(1).Text
              Case ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NONOTA 'nessuna nota richiesta: accetta direttamente
                bNote = True
              Case ConfigurazioneCanali.VariabiliGlobali.TIPO_NOTA.TN_NOTA 'nota richiesta: la chiede il browser (Note.aspx)
                bNote = False
                _result &= ";" & Riga.Cells(1).Text
            End Select
            If bNote Then
              ID = -1
              bEseguito = True
              ' Five parameters: cell 3 and cell 4 texts, the alarm number from cell 1 (CType
              ' throws if it isn't numeric), the user, and an empty string.
              Dim ParametriComando(4) As Object
              ParametriComando(0) = Riga.Cells(3).Text
              ParametriComando(1) = Riga.Cells(4).Text
              ParametriComando(2) = CType(Riga.Cells(1).Text, Integer)
              ParametriComando(3) = mUt
              ParametriComando(4) = ""
              ' When the last insert fails, the message is shown and Session("AcceptResult") is
              ' left unchanged.
              ID = mGC.InserisciComando(cComando.TIPO_COMANDO.TC_ACCETTAZIONE_ALLARME, ParametriComando)

            End If
          End If
        End If
      Next
      If ID < 0 Then
        'Errore inserimento comando
        MyMaster.MyGlobal.VisMessMan(Me, mErrComm)
      Else
        If bEseguito Then
          Dim Cont As Integer = 0
          ' A result above 0 keeps polling once a second; with gShortCommandTimeout = 5 the loop
          ' leaves when Cont reaches 6, after six sleeps.
          Dim res As Integer = mGC.ControllaComando(ID)
          While res > 0
            If Cont > MyMaster.MyGlobal.gShortCommandTimeout Then
              Exit While
            End If
            Thread.Sleep(1000)
            Cont += 1
            res = mGC.ControllaComando(ID)
          End While
          ' A negative result adds the error text and 1 adds "not executed"; 1 is also what
          ' remains when the wait ends while the command is still pending.
          If res < 0 Then _result &= ";" & mErrComm Else If res = 1 Then _result &= ";" & mCommNonEs
        End If
        Session("AcceptResult") = _result
      End If
    End If

  End Sub


  Protected Sub bCancella_Click(ByVal sender As Object, ByVal e As EventArgs)
    ' Only the saved selection is emptied, and the checkboxes clear when DataBound reapplies it.
    mListChecked.Clear()
    Session("GWChecked") = mListChecked
  End Sub
#End Region


  Public Function GetCallbackResult() As String Implements System.Web.UI.ICallbackEventHandler.GetCallbackResult
    ' RaiseCallbackEvent has already copied the reply into _result, so removing the key returns
    ' each reply only once.
    Session.Remove("AcceptResult")
    Return _result
  End Function
  Public Sub RaiseCallbackEvent(ByVal eventArgument As String) Implements System.Web.UI.ICallbackEventHandler.RaiseCallbackEvent
      ' The callback argument is ignored; the reply comes only from the session, or is empty if no
      ' accept has stored one.
      If Not Session("AcceptResult") Is Nothing Then
          _result = Session("AcceptResult").ToString
      Else
          _result = ""
      End If

  End Sub

End Class
