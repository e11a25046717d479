Imports System.Threading
Imports System.Globalization
Imports System.Web.Security

Public Class MasterLogin
    Inherits System.Web.UI.MasterPage
    Implements ClassiBase.ILanguage

    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    Protected WithEvents ContentPlaceHolder2 As Global.System.Web.UI.WebControls.ContentPlaceHolder

    Protected WithEvents lTitLinks As Global.System.Web.UI.WebControls.Label

    Protected WithEvents pLinks As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents pFooter As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents login As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Shared by every handler on this page: Page_Init fills it from Session, and CaricaLink and
    ''' the culture settings read its fields afterwards.
    ''' </summary>
    Public MyGlobal As New cGlobal

    '''<summary>
    '''Proprietà Profile.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Proprietà ApplicationInstance.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Settings are loaded from Session first because the language, redirect, culture and
    ''' connection steps below all read MyGlobal fields.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyGlobal.CaricaImpostazioniUtenti(Session)

        ' An empty mLangFile skips both the language load and UpdateLanguage, so controls keep
        ' their markup text.
        If MyGlobal.mLangFile <> "" Then
            MyGlobal.LoadLanguage(Server, Me.GetType, Page)
            UpdateLanguage(MyGlobal.mLang)
        End If

        ' With gAbUtenti set, a visitor who already has a gUtente goes straight to MainView.aspx;
        ' otherwise the login page is shown.
        If MyGlobal.gAbUtenti Then
            If Not MyGlobal.gUtente Is Nothing Then
                Response.Redirect("MainView.aspx")
            End If
        Else
            ' Without gAbUtenti, an Administrator account is created if it is missing, and the
            ' visitor is then signed in as Administrator with no login form.
            Dim sAnswer As String
            Dim sQuestion As String = "a"
            sAnswer = Membership.GeneratePassword(24, 0)
            If Not UserExists("Administrator") Then
                Try
                    Dim newuser As System.Web.Security.MembershipUser
                    Dim aStat As MembershipCreateStatus
                    ' Length is the larger of 24 and the provider minimum: a minimum of 7 gives
                    ' 24, and a minimum of 30 gives 30.
                    Dim sPassword As String = Membership.GeneratePassword(Math.Max(Membership.MinRequiredPasswordLength, 24), Membership.MinRequiredNonAlphanumericCharacters)
                    ' Failures reported in aStat are not checked, and any exception is swallowed,
                    ' so sign-in below still runs.
                    newuser = Membership.CreateUser("Administrator", sPassword, "", sQuestion, sAnswer, True, aStat)
                Catch ex As Exception

                End Try
            End If
            ' Issues a non-persistent forms authentication cookie for Administrator and redirects
            ' to the return URL or the default page.
            FormsAuthentication.RedirectFromLoginPage("Administrator", False)

        End If

        If MyGlobal.mLangFile <> "" Then
            MyGlobal.LoadLanguage(Server, Me.GetType, Page)
            Label1.Text = MyGlobal.mTitle
        End If
        ' Formatting needs a specific culture, so a neutral name such as "it" becomes one like
        ' "it-IT"; the UI culture accepts the name as given.
        Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(MyGlobal.mCulture)
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(MyGlobal.mCulture)

        Dim msProvider As MembershipProvider = Membership.Provider
        Dim msProviderType As Type = msProvider.GetType
        ' Writes the provider's private "_sqlConnectionString" field so later Membership calls use
        ' gConnStrConf; the provider type must declare that field, or GetField returns Nothing.
        Dim conFieldInfo As System.Reflection.FieldInfo = msProviderType.GetField("_sqlConnectionString", System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        conFieldInfo.SetValue(msProvider, MyGlobal.gConnStrConf)


    End Sub
    ''' <summary>
    ''' Scans every user with a linear search and stops at the first exact name match; it returns
    ''' False when there are no users.
    ''' </summary>
    Private Function UserExists(ByVal Name As String) As Boolean
        Dim u As System.Web.Security.MembershipUser
        UserExists = False
        For Each u In System.Web.Security.Membership.GetAllUsers
            If u.UserName = Name Then
                UserExists = True
                Exit For
            End If
        Next
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CaricaLink()
    End Sub

    ''' <summary>
    ''' Builds one image hyperlink per configured link from the gConnStrConf database and hides the
    ''' whole footer when there are none.
    ''' </summary>
    Private Sub CaricaLink()
        Dim mLinks As New WebConf.cListaLink
        mLinks.ConnectionString = MyGlobal.gConnStrConf
        mLinks.CaricaDati()
        Dim mLink As WebConf.cLink

        If mLinks.Tipi.Count = 0 Then
            pFooter.Visible = False
        Else

            pFooter.Visible = True
            For Each mLink In mLinks.Tipi.Values
                Dim vCtl As New System.Web.UI.WebControls.HyperLink
                Me.pLinks.Controls.Add(vCtl)

                vCtl.Text = ""
                ' The image is fetched through ImageHandler, with Immagine passed as the Image
                ' query value.
                vCtl.ImageUrl = "Handlers/ImageHandler.ashx?Type=Image&Image=" & mLink.Immagine
                vCtl.NavigateUrl = mLink.Link.Trim
                vCtl.Target = "_blank"
                vCtl.ToolTip = mLink.Nome.Trim
                ' The description is appended only when it is non-blank, so a tooltip reads, for
                ' example, "Docs - Manual".
                If mLink.Descrizione.Trim.Length > 0 Then
                    vCtl.ToolTip = vCtl.ToolTip & " - " & mLink.Descrizione.Trim

                End If
                vCtl.Style.Add("padding", "10px")
            Next
        End If
    End Sub
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' lTitLinks changes only when SetSection finds a "MasterLogin" section; otherwise its
        ' current text is kept.
        If Lang.SetSection("MasterLogin") Then

            Me.lTitLinks.Text = Lang.CercaVoce("lTitLinks", Me.lTitLinks.Text)

        End If

    End Sub

End Class
