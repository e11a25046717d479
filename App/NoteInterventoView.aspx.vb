' Shows the note of one maintenance intervention. The intervention is identified by begin and end
' times, probe type, ID and intervention type taken from the request. If any of these five values
' is missing, the response ends at once. The query must match all five values, and the first note
' found is HTML-encoded into Label1. Connection or query errors are shown in Label1 instead. The
' language is loaded into a new cGlobal of its own rather than through a master page.
Imports System.Data.SqlClient
Imports System.Data
Imports ClassiBase

Partial Public Class NoteInterventoView
Inherits System.Web.UI.Page
Implements ClassiBase.ILanguage


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Context.Request("BeginDate") Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        If Context.Request("EndDate") Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        If Context.Request("ProbeType") Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        If Context.Request("ID") Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        If Context.Request("IntType") Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If

        Dim DataIniInt As DateTime = Now
        Dim DataFineInt As DateTime = Now
        Dim TipoSonda As Integer = 0
        Dim ID As String = ""
        Dim IntType As Integer = 0

        ' The dates arrive as 12-digit strings; for example, "150324103000" becomes "15/03/24
        ' 10:30:00", which is then converted implicitly to DateTime using the current culture.
        ' Shorter strings make Substring throw.
        DataIniInt = Context.Request("BeginDate").ToString.Substring(0, 2) & "/" & Context.Request("BeginDate").ToString.Substring(2, 2) & "/" & Context.Request("BeginDate").ToString.Substring(4, 2) & " " & Context.Request("BeginDate").ToString.Substring(6, 2) & ":" & Context.Request("BeginDate").ToString.Substring(8, 2) & ":" & Context.Request("BeginDate").ToString.Substring(10, 2)
        DataFineInt = Context.Request("EndDate").ToString.Substring(0, 2) & "/" & Context.Request("EndDate").ToString.Substring(2, 2) & "/" & Context.Request("EndDate").ToString.Substring(4, 2) & " " & Context.Request("EndDate").ToString.Substring(6, 2) & ":" & Context.Request("EndDate").ToString.Substring(8, 2) & ":" & Context.Request("EndDate").ToString.Substring(10, 2)
        ' Implicit string-to-Integer conversion; non-numeric text throws here.
        TipoSonda = Context.Request("ProbeType")
        ID = Context.Request("ID").ToString()
        IntType = Context.Request("IntType")

        Dim MyGlobal As New cGlobal

        MyGlobal.LoadLanguage(Server, Me.GetType, Me)
        UpdateLanguage(MyGlobal.mLang)

        Using MyConn As New SqlConnection(MyGlobal.gConnStrConf)
            Try
                MyConn.Open()
            Catch ex As Exception
                Label1.Text = ex.Message
                Exit Sub
            End Try

            Try

                Dim SelectCmd As String
                Dim DsInt As New DataSet
                ' The dates are written back as yyyy-dd-MM text, and the period separators some
                ' cultures produce are turned into colons. ID is passed as a parameter, while the
                ' other values come from already-typed Integer and DateTime variables.
                SelectCmd = "select IM_Note from InterventiManutenzione where IM_TempoInizio='" & DataIniInt.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":") & "' and IM_TempoFine='" & DataFineInt.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":") & "' and IM_TipoSonda=" & TipoSonda & " and IM_ID=@ID and IM_TipoIntervento=" & IntType

                Dim MyAdapter As New SqlDataAdapter(SelectCmd, MyConn)
                MyAdapter.SelectCommand.Parameters.AddWithValue("@ID", ID)

                MyAdapter.Fill(DsInt, "MyColl")

                ' Only the first matching row is used; if none match, Label1 keeps its original
                ' text.
                For Each MyRow As DataRow In DsInt.Tables("MyColl").Rows
                    ' Encoding makes the stored note render as literal text rather than markup.
                    Label1.Text = Server.HtmlEncode(MyRow("IM_Note").ToString)
                    Exit For
                Next

            Catch ex As Exception
                Label1.Text = ex.Message
                Exit Sub
            End Try
        End Using


    End Sub

#Region "Language"
    ''' <summary>
    ''' Only the page title is translated on this page.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("NoteInterventoView") Then
            Me.Title = Lang.CercaVoce("Title", Me.Title)
        End If
    End Sub
#End Region
End Class
