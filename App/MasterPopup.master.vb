' Loads the user's settings from the session for each popup page, sends the user to the login page
' when user management is on and no one is signed in, applies the chosen language and culture, and
' marks the response as uncacheable.
Imports GestioneUtenti
Imports ClassiBase

Partial Class MasterPopup
    Inherits System.Web.UI.MasterPage
    Public MyGlobal As New cGlobal

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyGlobal.CaricaImpostazioniUtenti(Session)
        ' Redirect with endResponse set to True stops the request here, so nothing below runs for
        ' an anonymous user when user management is enabled.
        If MyGlobal.gAbUtenti AndAlso MyGlobal.gUtente Is Nothing Then Response.Redirect("Login.aspx", True)
        If MyGlobal.mLangFile <> "" Then
            MyGlobal.LoadLanguage(Server, Me.GetType, Page)
            Me.Label1.Text = MyGlobal.mTitle
        End If
        ' CreateSpecificCulture also accepts a neutral culture name for formatting, while the UI
        ' culture is built directly from the same name.
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture(MyGlobal.mCulture)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(MyGlobal.mCulture)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Expires = 60
        Response.ExpiresAbsolute = Now.AddMinutes(-1)
        Response.AddHeader("pragma", "no-cache")
        Response.AddHeader("cache-control", "private")
        Response.CacheControl = "no-cache"
    End Sub
End Class
