Imports ClassiBase
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ILanguage

    Private MyMaster As MasterLogin
    Private mModPass As String = "E' il primo login: la password deve essere modificata."
    Private mPassScad As String = "Password scaduta."
    Private mPassNonCrit As String = "La password non rispetta il criterio di complessità"
    Private mPassNonLen As String = "La password deve essere di almeno {0} caratteri"

    ''' <summary>
    ''' Nothing is set here unless MyGlobal.gAbUtenti is on, so with user management off the Login
    ''' control treats every attempt as failed. The checks run in a fixed order: first login,
    ''' expiry, complexity, then length. The first one that matches stores ChangeMessage and
    ''' ChangeUser in session and redirects to ChangePassword.aspx with endResponse True, which
    ''' stops the request. Only a password that passes all four marks the user authenticated.
    ''' </summary>
    Protected Sub Login1_Authenticate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.AuthenticateEventArgs) Handles Login1.Authenticate
        Dim Utente As GestioneUtenti.cUtente
        Dim myLog As ClassiGen.cLog

        If MyMaster.MyGlobal.gAbUtenti Then
            ' The user list is loaded on demand, only while it is empty; later requests reuse the
            ' list held in MyGlobal.
            If MyMaster.MyGlobal.ListaUtenti.Tipi.Count = 0 Then
                MyMaster.MyGlobal.ListaUtenti.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                MyMaster.MyGlobal.ListaUtenti.CaricaDati()
            End If
            ' The typed user name is trimmed before it is used as the lookup key, so leading and
            ' trailing spaces are ignored.
            If MyMaster.MyGlobal.ListaUtenti.Tipi.Contains(Login1.UserName.Trim) Then
                Utente = MyMaster.MyGlobal.ListaUtenti.Tipi(Trim(Login1.UserName))
                ' The stored password is compared by plain string equality with the trimmed typed
                ' password.
                If Utente.Password = Login1.Password.Trim Then
                    If Utente.ModificaPrima And Not Utente.Modificato Then
                        ' The language is applied again just before a message is stored, so
                        ' ChangePassword.aspx receives the translated text.
                        If Not MyMaster.MyGlobal.mLang Is Nothing Then
                            UpdateLanguage(MyMaster.MyGlobal.mLang)
                        End If

                        Session.Add("ChangeMessage", mModPass)
                        Session.Add("ChangeUser", Utente.Nome)
                        Response.Redirect("ChangePassword.aspx", True)
                    ElseIf Utente.IntervalloScadenza > 0 AndAlso Utente.TempoScadenza < Date.Now Then
                        If Not MyMaster.MyGlobal.mLang Is Nothing Then
                            UpdateLanguage(MyMaster.MyGlobal.mLang)
                        End If

                        Session.Add("ChangeUser", Utente.Nome)
                        Session.Add("ChangeMessage", mPassScad)
                        Response.Redirect("ChangePassword.aspx", True)
                    ElseIf MyMaster.MyGlobal.ListaUtenti.CritPass AndAlso Not GestioneUtenti.cListaUtenti.SoddisfaCriterio(Login1.Password.Trim, Utente.Nome) Then
                        If Not MyMaster.MyGlobal.mLang Is Nothing Then
                            UpdateLanguage(MyMaster.MyGlobal.mLang)
                        End If

                        Session.Add("ChangeMessage", mPassNonCrit)
                        Session.Add("ChangeUser", Utente.Nome)
                        Response.Redirect("ChangePassword.aspx", True)
                    ElseIf Login1.Password.Trim.Length < MyMaster.MyGlobal.ListaUtenti.MinLenPass Then
                        If Not MyMaster.MyGlobal.mLang Is Nothing Then
                            UpdateLanguage(MyMaster.MyGlobal.mLang)
                        End If

                        Session.Add("ChangeMessage", String.Format(mPassNonLen, MyMaster.MyGlobal.ListaUtenti.MinLenPass))
                        Session.Add("ChangeUser", Utente.Nome)
                        Response.Redirect("ChangePassword.aspx", True)
                    Else
                        ' On success, a log entry is written to the configuration database before
                        ' the user is marked authenticated and stored as CurrentUser in session.
                        myLog = New ClassiGen.cLog
                        myLog.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                        myLog.ScriviMessaggio("Web login: " & Utente.Nome)
                        e.Authenticated = True
                        Session.Add("CurrentUser", Utente.Nome)
                        Dim sQuestion As String
                        Dim sAnswer As String

                        sQuestion = "a"
                        sAnswer = "b"
                        ' The user is mirrored into ASP.NET Membership with fixed question and
                        ' answer strings and an empty e-mail. The creation status and any
                        ' exception are discarded, so login proceeds whether or not creation
                        ' succeeds.
                        If Not UserExists(Utente.Nome) Then
                            Try
                                Dim status As System.Web.Security.MembershipCreateStatus
                                Dim newUser As System.Web.Security.MembershipUser = _
                                System.Web.Security.Membership.CreateUser(Utente.Nome, Utente.Password, "", sQuestion, sAnswer, True, status)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks every Membership user until one name matches exactly, so the cost grows with the
    ''' number of registered users.
    ''' </summary>
    Private Function UserExists(ByVal Name As String) As Boolean
        Dim user As System.Web.Security.MembershipUser
        Dim ret As Boolean = False

        For Each user In System.Web.Security.Membership.GetAllUsers
            If user.UserName = Name Then
                ret = True
                Exit For
            End If
        Next
        UserExists = ret
    End Function

    ''' <summary>
    ''' MyMaster must be set here, before any postback event handler such as Login1_Authenticate
    ''' reads MyGlobal through it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyMaster = Me.Master
        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
    End Sub

    ''' <summary>
    ''' Each lookup passes the current text as its default, so a key missing from the "Login"
    ''' section keeps the existing text. When the section is absent, nothing changes.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("Login") Then
            mModPass = Lang.CercaVoce("ModPass", mModPass)
            mPassScad = Lang.CercaVoce("PassScad", mPassScad)
            mPassNonCrit = Lang.CercaVoce("PassNonCrit", mPassNonCrit)
            mPassNonLen = Lang.CercaVoce("PassNonLen", mPassNonLen)
            Title = Lang.CercaVoce("Title", Title)
            Login1.TitleText = Lang.CercaVoce("LoginTitle", Login1.TitleText)
            Login1.UserNameLabelText = Lang.CercaVoce("LoginName", Login1.UserNameLabelText)
            Login1.PasswordLabelText = Lang.CercaVoce("LoginPass", Login1.PasswordLabelText)
            Login1.RememberMeText = Lang.CercaVoce("LoginRem", Login1.RememberMeText)
            Login1.LoginButtonText = Lang.CercaVoce("LoginButt", Login1.LoginButtonText)
            Login1.FailureText = Lang.CercaVoce("FailureText", Login1.FailureText)
            Login1.UserNameRequiredErrorMessage = Lang.CercaVoce("ErrName", Login1.UserNameRequiredErrorMessage)
            Login1.PasswordRequiredErrorMessage = Lang.CercaVoce("ErrPass", Login1.PasswordRequiredErrorMessage)
        End If
    End Sub

    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete
    End Sub

    ''' <summary>
    ''' The Login control raises LoggedIn only after Authenticate has set e.Authenticated, so the
    ''' redirect happens only on a successful login.
    ''' </summary>
    Protected Sub Login1_LoggedIn(ByVal sender As Object, ByVal e As System.EventArgs) Handles Login1.LoggedIn
        Response.Redirect("MainView.aspx")
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
    End Sub
End Class
