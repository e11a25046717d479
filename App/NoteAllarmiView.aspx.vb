' Shows the stored note of one historical alarm, identified by the Date, Alarm and Input query
' values. Having no master, it builds its own cGlobal for the language and connection string and
' translates the title. It then reads SA_Note from StoricoAllarmi and writes the first match,
' HTML-encoded, into Label1, where connection and query errors are shown too.
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class NoteAllarmiView
    Inherits System.Web.UI.Page
    Implements ClassiBase.ILanguage


    ' *************************************************************
    ' *************************************************************
    ' *************************************************************
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim attrib(2) As Object

        attrib(0) = Context.Request("Date")
        ' Any missing parameter ends the response with nothing rendered.
        If attrib(0) Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        attrib(1) = Context.Request("Alarm")
        If attrib(1) Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If
        attrib(2) = Context.Request("Input")
        If attrib(2) Is Nothing Then
            Context.Response.End()
            Exit Sub
        End If

        ' *******************
        ' *** allarme
        ' *******************
        Dim datamess As Date = Now
        Dim alarm As String = ""
        Dim input As String = ""

        ' Date is read as six two-digit groups: 010224153000 becomes "01/02/24 15:30:00", which
        ' CDate parses with the current culture's day and month order. A value shorter than 12
        ' characters makes Substring throw here, outside the Try.
        datamess = CDate(attrib(0).ToString.Substring(0, 2) & "/" & attrib(0).ToString.Substring(2, 2) & "/" & attrib(0).ToString.Substring(4, 2) & " " & _
                            attrib(0).ToString.Substring(6, 2) & ":" & attrib(0).ToString.Substring(8, 2) & ":" & attrib(0).ToString.Substring(10, 2))
        alarm = attrib(1).ToString()
        input = attrib(2).ToString


        ' **************************
        ' Traduzioni
        ' **************************
        Dim MyGlob As New cGlobal
        ' Loads the language before UpdateLanguage and also supplies the connection string used
        ' below.
        MyGlob.LoadLanguage(Me.Server, Me.GetType(), Me)

        ' aggiornamento tradizione dati da cLanguage
        UpdateLanguage(MyGlob.mLang)

        Dim mCLConnection As New SqlConnection(MyGlob.gConnStrConf)
        Try
            Try
                mCLConnection.Open()
            Catch ex As Exception
                Me.Label1.Text = ex.Message
                Exit Sub
            End Try

            Dim mDsComandi As New DataSet()
            Dim mSQL As String
            Dim mAdp As SqlDataAdapter
            Dim mRow As DataRow


            ' The timestamp is written year-day-month: 1 February 2024 15:30:00 gives "2024-01-02
            ' 15:30:00". Replace turns a culture time separator of "." into ":".
            mSQL = "select SA_Note from StoricoAllarmi where SA_DataOra='" & datamess.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":") & "' and SA_TipoAll=@TipoAll" & _
                " and SA_IDIngresso=@IDIngresso"

            mAdp = New SqlDataAdapter(mSQL, mCLConnection)
            mAdp.SelectCommand.Parameters.AddWithValue("@TipoAll", alarm)
            mAdp.SelectCommand.Parameters.AddWithValue("@IDIngresso", input)
            mAdp.Fill(mDsComandi, "MyColl")

            ' Only the first row is shown; with no rows Label1 keeps its existing text.
            For Each mRow In mDsComandi.Tables("MyColl").Rows
                Me.Label1.Text = Server.HtmlEncode(mRow.Item("SA_Note").ToString)
                Exit For
            Next


        Catch ex As Exception
            Me.Label1.Text = Server.HtmlEncode(ex.Message)
            Exit Sub
        Finally
            ' Runs also when the inner Catch exits, so the connection is always disposed.
            If Not mCLConnection Is Nothing Then
                mCLConnection.Dispose()
            End If
        End Try

    End Sub

    Public Sub UpdateLanguage(Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Only the page title is translated, from section "NoteAllarmeView".
        If Lang.SetSection("NoteAllarmeView") = True Then

            Title = Lang.CercaVoce("Title", Title)


        End If

    End Sub


End Class
