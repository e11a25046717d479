Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports GestioneUtenti
Imports ClassiBase

Partial Public Class ChangePassword
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ClassiBase.ILanguage

    ''' <summary>
    ''' Both fields are filled only by RecuperaInfo, from the session values another page places
    ''' before sending the user here.
    ''' </summary>
    Dim mMessage As String
    Dim mNome As String
    Dim MyMaster As MasterLogin

    ''' <summary>
    ''' These are Italian defaults that UpdateLanguage replaces when a language is loaded, and
    ''' mNuovaPassNonLen keeps a {0} placeholder for the minimum length.
    ''' </summary>
    Dim mUtente As String = "Utente: "
    Dim mErrCambiaPass As String = "Errore nel cambiamento della password: "
    Dim mPassCamb As String = "Password cambiata con successo!"
    Dim mNuovaPassNonCrit As String = "La nuova password non rispetta il criterio di complessità"
    Dim mNuovaPassNonLen As String = "La nuova password deve essere di almeno {0} caratteri"

    ''' <summary>
    ''' If either session value is missing, the response is redirected to Login.aspx and ended, so
    ''' callers only go on with both mMessage and mNome set.
    ''' </summary>
    Private Sub RecuperaInfo()

        If Session("ChangeMessage") Is Nothing Then Response.Redirect("Login.aspx", True) : Exit Sub

        mMessage = CStr(Session("ChangeMessage"))

        If Session("ChangeUser") Is Nothing Then Response.Redirect("Login.aspx", True) : Exit Sub

        mNome = CStr(Session("ChangeUser"))

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The language is applied during Load so that the translated mUtente prefix is ready when
        ' Page_LoadComplete builds the label.
        MyMaster = CType(Master, MasterLogin)

        If Not MyMaster.MyGlobal.mLang Is Nothing Then UpdateLanguage(MyMaster.MyGlobal.mLang)
    End Sub

    ''' <summary>
    ''' Postback events run between Load and LoadComplete, so a message that ChangingPassword stores
    ''' in the session already shows in this request, for example "Utente: rossi. " followed by the
    ''' message.
    ''' </summary>
    Protected Sub Page_LoadComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LoadComplete

        RecuperaInfo()
        lInfo.Text = mUtente & mNome & ". " & mMessage

    End Sub

    ''' <summary>
    ''' Exiting without setting e.Cancel leaves the ChangePassword control to go on with its own
    ''' processing, while e.Cancel = True stops it.
    ''' </summary>
    Protected Sub ChangePassword1_ChangingPassword(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.LoginCancelEventArgs) Handles ChangePassword1.ChangingPassword

        RecuperaInfo()

        If mNome Is Nothing Then Exit Sub

        If Not MyMaster.MyGlobal.gAbUtenti Then Exit Sub

        ' The user list is loaded on first use only, when it has no entries yet.
        If MyMaster.MyGlobal.ListaUtenti.Tipi.Count = 0 Then
            MyMaster.MyGlobal.ListaUtenti.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            MyMaster.MyGlobal.ListaUtenti.CaricaDati()
        End If

        If MyMaster.MyGlobal.ListaUtenti.Tipi.Contains(mNome) Then

            Dim MyUtente As cUtente = CType(MyMaster.MyGlobal.ListaUtenti.Tipi.Item(mNome), cUtente)

            ' The stored password must match the trimmed current one, the new one must differ from
            ' it, and its trimmed length must not exceed 20.
            If MyUtente.Password <> ChangePassword1.CurrentPassword.Trim Then Exit Sub
            If MyUtente.Password = ChangePassword1.NewPassword.Trim Then Exit Sub
            If ChangePassword1.NewPassword.Trim.Length > 20 Then Exit Sub

            ' The complexity rule applies only when CritPass is enabled, and the session message
            ' is overwritten only while its key still exists, so the label shows the reason.
            If MyMaster.MyGlobal.ListaUtenti.CritPass AndAlso Not cListaUtenti.SoddisfaCriterio(ChangePassword1.NewPassword.Trim, MyUtente.Nome) Then
                If Not Session("ChangeMessage") Is Nothing Then Session("ChangeMessage") = mNuovaPassNonCrit
                e.Cancel = True
                Exit Sub
            End If

            ' With MinLenPass 8 and a new password "abc12" (5 characters), the label reads "La
            ' nuova password deve essere di almeno 8 caratteri".
            If ChangePassword1.NewPassword.Trim.Length < MyMaster.MyGlobal.ListaUtenti.MinLenPass Then
                If Not Session("ChangeMessage") Is Nothing Then Session("ChangeMessage") = String.Format(mNuovaPassNonLen, MyMaster.MyGlobal.ListaUtenti.MinLenPass)
                e.Cancel = True
                Exit Sub
            End If

            ' The previous values are kept so the cached user object can be restored if saving
            ' fails.
            Dim VecchiaPass As String = MyUtente.Password
            Dim VecchioModificato As Boolean = MyUtente.Modificato
            Dim VecchiaScadenza As Date = MyUtente.TempoScadenza
            MyUtente.Password = ChangePassword1.NewPassword.Trim
            ' Expiry is renewed only for a positive interval, for example 90 gives now plus 90
            ' days.
            If MyUtente.IntervalloScadenza > 0 Then MyUtente.TempoScadenza = Now.AddDays(MyUtente.IntervalloScadenza)
            MyUtente.Modificato = True

            If Not MyMaster.MyGlobal.mLang Is Nothing Then UpdateLanguage(MyMaster.MyGlobal.mLang)

            ' On failure the in-memory user goes back to its old state and the library's ExMessage
            ' is appended to the error text.
            If Not MyMaster.MyGlobal.ListaUtenti.ModificaPassword(MyUtente) Then
                MyUtente.Password = VecchiaPass
                MyUtente.Modificato = VecchioModificato
                MyUtente.TempoScadenza = VecchiaScadenza
                MyMaster.MyGlobal.VisMess(mErrCambiaPass & MyMaster.MyGlobal.ListaUtenti.ExMessage, Me.GetType, Page)
            Else

                MyMaster.MyGlobal.VisMess(mPassCamb, Me.GetType, Page)

                Session.Add("CurrentUser", MyUtente.Nome)

                Dim LogH As New ClassiGen.cLog
                LogH.ConnectionString = MyMaster.MyGlobal.gConnStrConf
                LogH.ScriviMessaggio("Web login: " & MyUtente.Nome)

                Dim sQuestion As String = "a"
                Dim sAnswer As String = "b"

                ' The user is added to ASP.NET Membership only when no account with that name
                ' exists yet, created approved with an empty email.
                If Not UserExists(MyUtente.Nome) Then

                    Dim mUser As MembershipUser
                    Dim status As MembershipCreateStatus

                    Try
                        mUser = Membership.CreateUser(MyUtente.Nome, MyUtente.Password, "", sQuestion, sAnswer, True, status)
                    Catch ex As Exception

                    End Try

                End If

                ' This issues a non-persistent forms authentication ticket and redirects to the
                ' return URL or the default page.
                FormsAuthentication.RedirectFromLoginPage(MyUtente.Nome, False)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Scans every Membership user and stops at the first name equal to Name, returning False when
    ''' none match.
    ''' </summary>
    Private Function UserExists(ByVal Name As String) As Boolean

        Dim res As Boolean = False

        For Each User As MembershipUser In Membership.GetAllUsers

            If User.UserName = Name Then res = True : Exit For

        Next

        Return res

    End Function

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage

        ' When the section is absent all texts keep their current values, and each CercaVoce gets
        ' the current text as its fallback.
        If Not Lang.SetSection("ChangePassword") Then Exit Sub

        mUtente = Lang.CercaVoce("Utente", mUtente)
        mErrCambiaPass = Lang.CercaVoce("ErrCambiaPass", mErrCambiaPass)
        mPassCamb = Lang.CercaVoce("PassCamb", mPassCamb)
        mNuovaPassNonCrit = Lang.CercaVoce("NuovaPassNonCrit", mNuovaPassNonCrit)
        mNuovaPassNonLen = Lang.CercaVoce("NuovaPassNonLen", mNuovaPassNonLen)
        Title = Lang.CercaVoce("Title", Title)

        With ChangePassword1
            .ChangePasswordTitleText = Lang.CercaVoce("CPTitle", .ChangePasswordTitleText)
            .PasswordLabelText = Lang.CercaVoce("CPPass", .PasswordLabelText)
            .NewPasswordLabelText = Lang.CercaVoce("CPNuovaPass", .NewPasswordLabelText)
            .ConfirmNewPasswordLabelText = Lang.CercaVoce("CPConfPass", .ConfirmNewPasswordLabelText)
            .ChangePasswordButtonText = Lang.CercaVoce("CPButtCambia", .ChangePasswordButtonText)
            .CancelButtonText = Lang.CercaVoce("CPAnnulla", .CancelButtonText)
            .ChangePasswordFailureText = Lang.CercaVoce("PassFailure", .ChangePasswordFailureText)
            .ConfirmPasswordCompareErrorMessage = Lang.CercaVoce("ConfPassFail", .ConfirmPasswordCompareErrorMessage)
            .ConfirmPasswordRequiredErrorMessage = Lang.CercaVoce("ErrConfPass", .ConfirmPasswordRequiredErrorMessage)
            .NewPasswordRegularExpressionErrorMessage = Lang.CercaVoce("PassDiv", .NewPasswordRegularExpressionErrorMessage)
            .NewPasswordRequiredErrorMessage = Lang.CercaVoce("ErrNewPass", .NewPasswordRequiredErrorMessage)
            .PasswordRequiredErrorMessage = Lang.CercaVoce("ErrPass", .PasswordRequiredErrorMessage)
            .UserNameRequiredErrorMessage = Lang.CercaVoce("ErrName", .UserNameRequiredErrorMessage)
        End With

    End Sub

End Class
