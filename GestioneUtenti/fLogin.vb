Imports ClassiBase
Imports ClassiGen
Imports System.Windows.Forms

Public Class fLogin
    Implements ILanguage

    ''' <summary>
    ''' Users loaded by Caricadati; Tipi is looked up by user name and its values fill the name
    ''' list.
    ''' </summary>
    Private mListaUt As New cListaUtenti
    Private mConnStr As String
    ''' <summary>
    ''' Set only when a login or a password change succeeds, so Utente stays Nothing after a cancel.
    ''' </summary>
    Private mUtente As cUtente
    ''' <summary>
    ''' True while the change-password fields are shown; only CambiaPass changes it.
    ''' </summary>
    Private mCambia As Boolean = False
    Private mUltimoUtente As Boolean = False
    ''' <summary>
    ''' Name stored in the UltimoUtente property when the users were loaded.
    ''' </summary>
    Private mUlUt As String
    ''' <summary>
    ''' Passed to the user list before it loads, in fLogin_Load.
    ''' </summary>
    Private mAbilitaManutenzione As Boolean = False

#Region "Language"

    Private mMsgBoxCap As String = "Attenzione"
    Private mPassDiv As String = "La nuova Password deve essere diversa dalla precedente."
    Private mPassNull As String = "La nuova Password non può essere nulla."
    Private mPassCamb As String = "Password cambiata."
    Private mErrCambia As String = "Errore nel cambiamento della password: "
    Private mError As String = "Errore: "
    Private mNuovaPass As String = "I campi Nuova Password e Conferma Nuova Password non sono uguali."
    Private mPassErr As String = "Password Errata"
    Private mPrimoLogin As String = "E' il primo login: la password deve essere modificata."
    Private mPassScaduta As String = "Password scaduta."
    Private mErrUt As String = "Errore nel caricamento degli utenti: "
    Private mVecchiaPass As String = "Vecchia Password:"
    Private mPass As String = "Password:"
    Private mPassNonCrit As String = "La password non rispetta il criterio di complessità"
    ''' <summary>
    ''' {0} is replaced by the list's minimum password length.
    ''' </summary>
    Private mPassNonLen As String = "La password deve essere di almeno {0} caratteri"
    Private mNuovaPassNonCrit As String = "La nuova password non rispetta il criterio di complessità"
    Private mNuovaPassNonLen As String = "La nuova password deve essere di almeno {0} caratteri"

#End Region

    Public ReadOnly Property Utente() As cUtente
        Get
            Utente = mUtente
        End Get
    End Property

    Public ReadOnly Property UltimoUtente() As Boolean
        Get
            UltimoUtente = mUltimoUtente
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ControllaPassword()
    End Sub

    ''' <summary>
    ''' Works in two modes chosen by mCambia. Typed text is trimmed before comparing, so leading or
    ''' trailing spaces are ignored. The form closes with OK only on success; every failed check
    ''' shows a message and keeps it open.
    ''' </summary>
    Private Sub ControllaPassword()
        Dim MyUt As cUtente
        Dim MyUtClass As cGen

        ' With no user listed or selected, the click does nothing.
        If cbNome.SelectedIndex < 0 Then Exit Sub
        ' The combo holds only names of active and enabled users, so the lookup key comes from
        ' that list.
        MyUt = mListaUt.Tipi(cbNome.Items(cbNome.SelectedIndex).ToString)

        If mCambia Then     'se fa il cambia password
            If MyUt.Password = Trim(tPassword.Text) Then    'se la vecchia password è corretta
                If Trim(tNuovaP.Text) = Trim(tNuovaPC.Text) Then    'controlla che la nuova password ed il controllo siano uguali
                    ' Checks run in order: same as the old password, empty, complexity (only when
                    ' CritPass is on), then length; the first one that fails stops the change.
                    If Trim(tNuovaP.Text) = MyUt.Password Then
                        MsgBox(mPassDiv, MsgBoxStyle.OkOnly, Me.Text)
                    ElseIf Trim(tNuovaP.Text) = "" Then
                        MsgBox(mPassNull, MsgBoxStyle.OkOnly, Me.Text)
                    ElseIf mListaUt.CritPass AndAlso Not cListaUtenti.SoddisfaCriterio(Trim(tNuovaP.Text), MyUt.Nome) Then
                        MsgBox(mNuovaPassNonCrit, MsgBoxStyle.Information, Me.Text)
                    ElseIf Trim(tNuovaP.Text).Length < mListaUt.MinLenPass Then
                        MsgBox(String.Format(mNuovaPassNonLen, mListaUt.MinLenPass), MsgBoxStyle.Information, Me.Text)
                    Else
                        ' Old values are kept so that, if saving fails, the user in memory is
                        ' restored and a later attempt starts from the stored state.
                        Dim VecchiaPass As String = MyUt.Password
                        Dim VecchioModificato As Boolean = MyUt.Modificato
                        Dim VecchiaScadenza As Date = MyUt.TempoScadenza
                        MyUt.Password = Trim(tNuovaP.Text)
                        ' Expiry restarts only for users with an interval; for example, interval
                        ' 90 gives a new expiry 90 days from now, while interval 0 keeps the old
                        ' date.
                        If MyUt.IntervalloScadenza > 0 Then
                            MyUt.TempoScadenza = Now.AddDays(MyUt.IntervalloScadenza)
                        End If
                        ' Marking the password as changed stops the first-login rule below from
                        ' forcing another change.
                        MyUt.Modificato = True
                        If Not mListaUt.ModificaPassword(MyUt) Then
                            MyUt.Password = VecchiaPass
                            MyUt.Modificato = VecchioModificato
                            MyUt.TempoScadenza = VecchiaScadenza
                            MsgBox(mErrCambia & mListaUt.ExMessage, MsgBoxStyle.OkOnly, mMsgBoxCap)
                            Exit Sub
                        End If
                        mUtente = MyUt
                        MsgBox(mPassCamb, MsgBoxStyle.OkOnly, Me.Text)
                        If mUlUt = mUtente.Nome Then
                            mUltimoUtente = True
                        Else
                            mUltimoUtente = False
                        End If
                        ' The chosen name is saved as the last user; a failed write only shows a
                        ' warning and the login still completes.
                        MyUtClass = New cGen
                        MyUtClass.ConnectionString = mConnStr
                        If Not MyUtClass.ScriviProprieta("UltimoUtente", cbNome.Items(cbNome.SelectedIndex).ToString) Then
                            MsgBox(mError & MyUtClass.ExMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, mMsgBoxCap)
                        End If
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                Else
                    MsgBox(mNuovaPass, MsgBoxStyle.OkOnly, Me.Text)
                End If
            Else
                MsgBox(mPassErr, MsgBoxStyle.OkOnly, Me.Text)
                tPassword.Text = ""
            End If
        Else
            ' A correct password can still be refused: first login without a change, expiry,
            ' complexity and minimum length each switch the form to change mode instead of logging
            ' in.
            If MyUt.Password = Trim(tPassword.Text) Then        'controllo della password normale
                If (MyUt.ModificaPrima And Not MyUt.Modificato) Then
                    CambiaPass(True)
                    MsgBox(mPrimoLogin, MsgBoxStyle.Information, Me.Text)
                ElseIf MyUt.IntervalloScadenza > 0 AndAlso MyUt.TempoScadenza < Now Then
                    CambiaPass(True)
                    MsgBox(mPassScaduta, MsgBoxStyle.Information, Me.Text)
                ElseIf mListaUt.CritPass AndAlso Not cListaUtenti.SoddisfaCriterio(tPassword.Text.Trim, MyUt.Nome) Then
                    CambiaPass(True)
                    MsgBox(mPassNonCrit, MsgBoxStyle.Information, Me.Text)
                ElseIf tPassword.Text.Trim.Length < mListaUt.MinLenPass Then
                    CambiaPass(True)
                    MsgBox(String.Format(mPassNonLen, mListaUt.MinLenPass), MsgBoxStyle.Information, Me.Text)
                Else
                    mUtente = MyUt
                    If mUlUt = mUtente.Nome Then
                        mUltimoUtente = True
                    Else
                        mUltimoUtente = False
                    End If
                    MyUtClass = New cGen
                    MyUtClass.ConnectionString = mConnStr
                    If Not MyUtClass.ScriviProprieta("UltimoUtente", cbNome.Items(cbNome.SelectedIndex).ToString) Then
                        MsgBox(mError & MyUtClass.ExMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, mMsgBoxCap)
                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                MsgBox(mPassErr, MsgBoxStyle.OkOnly, Me.Text)
                tPassword.Text = ""
            End If
        End If

    End Sub

    Private Sub fLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Connection and maintenance flag must reach the list before Caricadati loads it;
        ' CambiaPass(False) then starts in normal mode.
        mListaUt.ConnectionString = mConnStr
        mListaUt.AbilitaManutenzione = mAbilitaManutenzione
        Caricadati()
        CambiaPass(False)

    End Sub

    ''' <summary>
    ''' A failed load only shows a warning and the name list is filled from whatever the user list
    ''' holds. k becomes the position, among the listed names only, of the last user; for example,
    ''' users A (active), B (inactive) and C (active) with last user C give items A and C, and k is
    ''' 1.
    ''' </summary>
    Public Sub Caricadati()
        Dim MyUtClass As cGen
        Dim k As Integer
        Dim ValProp As String = ""
        Dim Cont As Integer = 0

        k = 0
        If Not mListaUt.CaricaDati Then
            MsgBox(mErrUt & mListaUt.ExMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, mMsgBoxCap)
        End If
        MyUtClass = New cGen
        MyUtClass.ConnectionString = mConnStr
        ' A negative result from LeggiProprieta means an error; ValProp then keeps its empty start
        ' value.
        If MyUtClass.LeggiProprieta("UltimoUtente", ValProp) < 0 Then
            MsgBox(mErrUt & MyUtClass.ExMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, mMsgBoxCap)
        End If
        mUlUt = ValProp
        cbNome.Items.Clear()
        Dim MyUt As cUtente
        For Each MyUt In mListaUt.Tipi.Values
            If MyUt.Attivo AndAlso MyUt.Abilitato Then
                cbNome.Items.Add(MyUt.Nome)
                If ValProp = MyUt.Nome Then
                    k = Cont
                End If
                Cont += 1
            End If
        Next
        ' A last user who is not listed leaves k at 0, selecting the first name; with an empty
        ' list nothing is selected.
        If k < cbNome.Items.Count Then cbNome.SelectedIndex = k
        tPassword.Text = ""
    End Sub

    ''' <summary>
    ''' Only stores settings; users are loaded when the form loads.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal iAbilitaManutenzione As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        mConnStr = ConnectionString
        ' Add any initialization after the InitializeComponent() call.
        mAbilitaManutenzione = iAbilitaManutenzione
    End Sub

    Private Sub tPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' In change mode Enter moves to the new-password field, since the check needs all
            ' three fields.
            If mCambia Then
                tNuovaP.Focus()
            Else
                ControllaPassword()
            End If
        End If
    End Sub

    Private Sub bCambiaPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCambiaPass.Click
        CambiaPass(True)
    End Sub

    ''' <summary>
    ''' Shows or hides the two new-password fields and resizes the form to fit them (284 or 208).
    ''' Cancel is enabled only in change mode.
    ''' </summary>
    Private Sub CambiaPass(ByVal MyBool As Boolean)

        Label3.Visible = MyBool
        Label4.Visible = MyBool
        tNuovaP.Visible = MyBool
        tNuovaPC.Visible = MyBool
        bCambiaPass.Enabled = Not MyBool
        bAnnulla.Enabled = MyBool
        mCambia = MyBool
        If MyBool Then
            ' Label2 is set only here, so a language change takes effect at the next call to
            ' CambiaPass, which Load always makes.
            Label2.Text = mVecchiaPass
            Me.Height = 284
        Else
            Label2.Text = mPass
            Me.Height = 208
        End If
        tPassword.Select()
    End Sub

    Private Sub bAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnulla.Click
        ' In change mode cancel only returns to normal login without closing.
        If mCambia Then
            CambiaPass(False)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub tNuovaP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tNuovaP.KeyDown
        If e.KeyCode = Keys.Enter Then
            tNuovaPC.Focus()
        End If
    End Sub

    Private Sub tNuovaPC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tNuovaPC.KeyDown
        If e.KeyCode = Keys.Enter Then
            ControllaPassword()
        End If
    End Sub

    ''' <summary>
    ''' Form texts come from the fLogin section and shared texts from Generali; each key that is
    ''' missing keeps its current text.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fLogin") Then
            mPassDiv = Lang.CercaVoce("PassDiv", mPassDiv)
            mPassNull = Lang.CercaVoce("PassNull", mPassNull)
            mPassCamb = Lang.CercaVoce("PassCamb", mPassCamb)
            mErrCambia = Lang.CercaVoce("ErrCambia", mErrCambia)
            mNuovaPass = Lang.CercaVoce("NuovaPass", mNuovaPass)
            mPassErr = Lang.CercaVoce("PassErr", mPassErr)
            mPrimoLogin = Lang.CercaVoce("PrimoLogin", mPrimoLogin)
            mPassScaduta = Lang.CercaVoce("PassScaduta", mPassScaduta)
            mVecchiaPass = Lang.CercaVoce("VecchiaPass", mVecchiaPass)
            mPass = Lang.CercaVoce("Pass", mPass)
            mPassNonCrit = Lang.CercaVoce("PassNonCrit", mPassNonCrit)
            mPassNonLen = Lang.CercaVoce("PassNonLen", mPassNonLen)
            mNuovaPassNonCrit = Lang.CercaVoce("NuovaPassNonCrit", mNuovaPassNonCrit)
            mNuovaPassNonLen = Lang.CercaVoce("NuovaPassNonLen", mNuovaPassNonLen)

            Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Label3.Text = Lang.CercaVoce("label3", Label3.Text)
            Label4.Text = Lang.CercaVoce("label4", Label4.Text)
            bCambiaPass.Text = Lang.CercaVoce("bCambiaPass", bCambiaPass.Text)
        End If

        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            mError = Lang.CercaVoce("Error", mError)
            mErrUt = Lang.CercaVoce("ErrUt", mErrUt)
            bAnnulla.Text = Lang.CercaVoce("bAnnulla", bAnnulla.Text)
        End If
    End Sub

End Class
