' Lists every row of the Azioni table, ordered by AZ_Tempo, in GridView1 through SqlDataSource1.
' The data source receives its connection string and query when it loads. Just before rendering,
' the codes in columns 2 and 3 are replaced with readable alarm and activity names.
Imports ConfigurazioneCanali
Imports ClassiBase

Partial Public Class AzioniNonEseguite
    Inherits System.Web.UI.Page
    Implements ILanguage

    Private MyMaster As MasterPopup

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = Me.Master

        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If

        ' The time column's format combines the global date format with a fixed time part; for
        ' example, "dd/MM/yyyy" gives "{0:dd/MM/yyyy HH:mm:ss}".
        CType(GridView1.Columns(4), BoundField).DataFormatString = "{0:" & MyMaster.MyGlobal.mDateFormat & " HH:mm:ss}"

    End Sub


    Private Sub CaricaDati()
        SqlDataSource1.SelectCommand = "SELECT * FROM Azioni order by AZ_Tempo"
    End Sub

    Protected Sub SqlDataSource1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles SqlDataSource1.Load
        SqlDataSource1.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        CaricaDati()
    End Sub


    Protected Sub GridView1_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.PreRender
        ColoraRighe()
    End Sub

    ''' <summary>
    ''' Runs at PreRender, after binding; cells 2 and 3 must still hold integer text, because CInt
    ''' fails on anything else.
    ''' </summary>
    Private Sub ColoraRighe()
        For Each MyRow As GridViewRow In GridView1.Rows
            MyRow.Cells(2).Text = StringaTipoAllarme(CInt(MyRow.Cells(2).Text))
            MyRow.Cells(3).Text = StringaTipoAttività(CInt(MyRow.Cells(3).Text))
        Next

    End Sub


#Region "Language"
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        VariabiliGlobali.UpdateLanguage(Lang)
        If Lang.SetSection("AzioniNonEseguite") Then
            Me.Title = Lang.CercaVoce("Title", Title)
            Label1.Text = Lang.CercaVoce("Label1", Label1.Text)
            ' Exactly five columns are translated, using the keys dgwAzCol1 to dgwAzCol5.
            For I As Integer = 0 To 4
                GridView1.Columns(I).HeaderText = Lang.CercaVoce("dgwAzCol" & (I + 1), GridView1.Columns(I).HeaderText)
            Next
        End If

    End Sub
#End Region

End Class
