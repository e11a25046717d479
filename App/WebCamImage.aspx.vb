Partial Public Class WebCamImage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim MyRand As New Random
    Dim MyMaster As MasterPopup

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = CType(Master, MasterPopup)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The refresh setting is in seconds, so 5 gives a 5000 ms timer interval.
        Timer1.Interval = MyMaster.MyGlobal.gRefreshMain * 1000

    End Sub

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        Dim MyParam(1) As Object
        MyParam(0) = Context.Request("Input")
        ' A missing parameter ends the response without rendering the page.
        If MyParam(0) Is Nothing Then Context.Response.End() : Exit Sub

        MyParam(1) = Context.Request("WebCam")
        If MyParam(1) Is Nothing Then Context.Response.End() : Exit Sub

        ' The webcam index is shown one-based, so WebCam=0 is labelled "WebCam 1".
        Label1.Text = Server.HtmlEncode(MyParam(0).ToString) & " - WebCam " & CInt(MyParam(1)) + 1
        Title = "Ralravik Telecontrollo - " & Label1.Text

        MyRand = New Random()

        ' The random Rand value makes each image URL distinct, so the browser fetches a new frame
        ' instead of reusing a cached one.
        MyImg.ImageUrl = "~/Handlers/WebCamHandler.ashx?Input=" & Server.UrlEncode(MyParam(0).ToString) & "&WebCam=" & Server.UrlEncode(MyParam(1).ToString) & "&Rand=" & MyRand.Next()

    End Sub

End Class
