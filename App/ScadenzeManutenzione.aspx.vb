Imports ClassiBase
Imports System.Web.UI.WebControls
Imports ManutenzioneSonde.VariabiliGlobali

Partial Public Class ScadenzeManutenzione
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ILanguage

    ''' <summary>
    ''' MyMaster is set in Page_Init, which runs before Page_Load and SqlDataSource1_Load, both of
    ''' which read MyGlobal through it.
    ''' </summary>
    Private MyMaster As MasterPopup
    ''' <summary>
    ''' The input and output lists are filled only by CaricaDati, and only when group filtering
    ''' applies.
    ''' </summary>
    Private mListaIngressi As ConfigurazioneCanali.cListaIngressi = New ConfigurazioneCanali.cListaIngressi
    Private mListaUscite As ConfigurazioneCanali.cConfUscite = New ConfigurazioneCanali.cConfUscite

    ''' <summary>
    ''' These are default texts that UpdateLanguage may replace; mScaduta is placed directly in
    ''' front of the formatted expiry date.
    ''' </summary>
    Private mNessunaScadenza As String = "Nessuna scadenza"
    Private mScaduta As String = "Scaduta il "

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = Me.Master
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
        ' The grid's first column shows the global date format followed by the time. Example: with
        ' mDateFormat "dd/MM/yyyy", the format string is "{0:dd/MM/yyyy HH:mm:ss}".
        DirectCast(GridView1.Columns(0), System.Web.UI.WebControls.BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Lista As ManutenzioneSonde.cListaScadenze

        ' When the maintenance feature is off, the user is sent to Login.aspx; endResponse True
        ' stops the rest of the page.
        If Not MyMaster.MyGlobal.gManutenzione Then
            Response.Redirect("Login.aspx", True)
        End If

        ' The summary labels are computed only on the first request; on postbacks they keep the
        ' text restored from view state.
        If Not IsPostBack Then
            Lista = New ManutenzioneSonde.cListaScadenze
            Lista.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            Lista.CaricaDati()
            ' After this call, ProssimaManutenzione and ProssimaCalibrazione are Nothing when
            ' there is no deadline of that kind, which selects the "no deadline" branch.
            Lista.CalcolaProssimeScadenze()
            If Lista.ProssimaManutenzione Is Nothing Then
                lScadManut.Text = mNessunaScadenza
                lScadManut.ForeColor = System.Drawing.Color.Black
                lIDManut.Text = ""
            Else
                ' A deadline strictly earlier than now is shown in red with the mScaduta prefix;
                ' otherwise the date is shown in black.
                If Lista.ProssimaManutenzione.Tempo < Now Then
                    lScadManut.Text = mScaduta & Lista.ProssimaManutenzione.Tempo.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    lScadManut.ForeColor = System.Drawing.Color.Red
                Else
                    lScadManut.Text = Lista.ProssimaManutenzione.Tempo.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    lScadManut.ForeColor = System.Drawing.Color.Black
                End If
                lIDManut.Text = StringaTipoSonda(Lista.ProssimaManutenzione.TipoSonda) & " " & Lista.ProssimaManutenzione.ID
            End If
            If Lista.ProssimaCalibrazione Is Nothing Then
                lScadCal.Text = mNessunaScadenza
                lScadCal.ForeColor = System.Drawing.Color.Black
                lIDCal.Text = ""
            Else
                If Lista.ProssimaCalibrazione.Tempo < Now Then
                    lScadCal.Text = mScaduta & Lista.ProssimaCalibrazione.Tempo.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    lScadCal.ForeColor = System.Drawing.Color.Red
                Else
                    lScadCal.Text = Lista.ProssimaCalibrazione.Tempo.ToString(MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
                    lScadCal.ForeColor = System.Drawing.Color.Black
                End If
                lIDCal.Text = StringaTipoSonda(Lista.ProssimaCalibrazione.TipoSonda) & " " & Lista.ProssimaCalibrazione.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds an extra WHERE fragment that limits SM_ID to the channels the user may see. The
    ''' filter is applied only when groups are enabled, unless the user belongs to group "1" without
    ''' ForzaGruppo. Inputs and outputs share PrimoT, so they form one bracketed OR group. Example:
    ''' input A and output B give " and (SM_ID='A' or SM_ID='B')". With no permitted channel, the
    ''' fragment becomes " and SM_ID=''".
    ''' </summary>
    Private Sub CaricaDati()
        Dim CondizioneCanale As String = ""
        Dim PrimoT As Boolean = True

        If MyMaster.MyGlobal.gAbGruppi AndAlso Not (MyMaster.MyGlobal.gUtente.Gruppi.Contains("1") And Not MyMaster.MyGlobal.gUtente.ForzaGruppo) Then
            mListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaIngressi.CaricaDati()
            For Each Ing As ConfigurazioneCanali.cMainIngresso In mListaIngressi.Tipi.Values
                If MyMaster.MyGlobal.gUtente.AppartieneForza(Ing.Gruppi) Then
                    If PrimoT Then
                        PrimoT = False
                        CondizioneCanale = " and (SM_ID='" & Ing.ID & "'"
                    Else
                        CondizioneCanale = CondizioneCanale & " or SM_ID='" & Ing.ID & "'"
                    End If
                End If
            Next
            mListaUscite.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            mListaUscite.CaricaDati()
            For Each Usc As ConfigurazioneCanali.cUscita In mListaUscite.Tipi.Values
                If MyMaster.MyGlobal.gUtente.AppartieneForza(Usc.Gruppi) Then
                    If PrimoT Then
                        PrimoT = False
                        CondizioneCanale = " and (SM_ID='" & Usc.ID & "'"
                    Else
                        CondizioneCanale = CondizioneCanale & " or SM_ID='" & Usc.ID & "'"
                    End If
                End If
            Next
            If CondizioneCanale = "" Then
                CondizioneCanale = " and SM_ID=''"
            Else
                CondizioneCanale = CondizioneCanale & ")"
            End If
        End If


        ' "where 1=1" lets the fragment, which always starts with " and", be appended even when it
        ' is empty, in which case every row is selected.
        SqlDataSource1.SelectCommand = "SELECT [SM_Tempo],[SM_TipoSonda],[SM_ID],[SM_TipoScadenza] FROM ScadenzeManutenzione where 1=1" & CondizioneCanale & " order by SM_Tempo"
    End Sub

    ''' <summary>
    ''' The connection string and query are set every time the data source loads, so each request
    ''' runs the query built for the current user.
    ''' </summary>
    Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlDataSource1.Load
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub


    Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.PreRender
        ColoraRighe()
    End Sub

    ''' <summary>
    ''' Runs at PreRender, after binding, so cell text holds the bound values. Cells 1 and 3 hold
    ''' numeric codes that are replaced with text. CInt throws if a cell is not numeric. Cell 0 is
    ''' parsed back with CDate from the column's display format. Rows with a time at or before now
    ''' are highlighted, whereas the summary labels use a strict "before now" comparison.
    ''' </summary>
    Private Sub ColoraRighe()
        For Each R As GridViewRow In GridView1.Rows
            R.Cells(1).Text = StringaTipoSonda(CInt(R.Cells(1).Text))
            R.Cells(3).Text = StringaTipoScadenza(CInt(R.Cells(3).Text))
            If CDate(R.Cells(0).Text) <= Now Then
                R.BackColor = System.Drawing.Color.FromName("#ff5655")
            End If
        Next
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        Dim I As Integer

        ' The shared texts in ManutenzioneSonde.VariabiliGlobali are updated first, before this
        ' page's own section is selected.
        ManutenzioneSonde.VariabiliGlobali.UpdateLanguage(Lang)
        If Lang.SetSection("ScadenzeManutenzione") Then
            mNessunaScadenza = Lang.CercaVoce("NessunaScadenza", mNessunaScadenza)
            mScaduta = Lang.CercaVoce("Scaduta", mScaduta)
            Title = Lang.CercaVoce("Title", Title)
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            pProxScad.GroupingText = Lang.CercaVoce("pProxScad", pProxScad.GroupingText)
            lProssManut.Text = Lang.CercaVoce("lProssManut", lProssManut.Text)
            lProssCal.Text = Lang.CercaVoce("lProssCal", lProssCal.Text)
            pTutteSc.GroupingText = Lang.CercaVoce("pTutteSc", pTutteSc.GroupingText)
            For I = 0 To GridView1.Columns.Count - 1
                ' Since + binds tighter than &, I + 1 is computed first, so column 0 reads key
                ' "dgwScadenzeCol1", column 1 reads "dgwScadenzeCol2", and so on.
                GridView1.Columns(I).HeaderText = Lang.CercaVoce("dgwScadenzeCol" & I + 1, GridView1.Columns(I).HeaderText)
            Next
        End If
    End Sub
End Class
