' Edits a mail configuration held in MyTableColl (SMTP server, port, sender, subject, body,
' optional credentials and three St texts) plus a grid of addresses, on top of the generic
' group-form base class. CaricaDati fills the controls from the collection after the base load
' succeeds. MySalva copies the controls back, trimmed, and raises mMod on any difference. It runs
' before both the base save and the base closing handler, so the base sees current values and the
' modified flag. CustomEliminato marks an address inactive rather than removing it, and
' CustomNuovoOk reuses an inactive entry when the same address is added again.
Partial Public Class fMailConfClass
    Inherits GestioneUtenti.cFormClassGroup(Of cSingleMail, cInvioMail, fMailDlg, String)

#Region "Controlli"

    ''' <summary>
    ''' Each property in this region returns or replaces the designer field behind it, and the rest
    ''' of the class reads those fields directly, so a control assigned here is the one CaricaDati
    ''' and MySalva use.
    ''' </summary>
    Public Property SMTP() As TextBox
        Get
            Return tbSMTP
        End Get
        Set(ByVal val As TextBox)
            tbSMTP = val
        End Set
    End Property

    Public Property IndMitt() As TextBox
        Get
            Return tbIndMitt
        End Get
        Set(ByVal val As TextBox)
            tbIndMitt = val
        End Set
    End Property

    Public Property Soggetto() As TextBox
        Get
            Return tbSoggetto
        End Get
        Set(ByVal val As TextBox)
            tbSoggetto = val
        End Set
    End Property

    Public Property Corpo() As TextBox
        Get
            Return tbCorpo
        End Get
        Set(ByVal val As TextBox)
            tbCorpo = val
        End Set
    End Property

    Public Property AbilitaOrario() As CheckBox
        Get
            Return cbAbilitaOrario
        End Get
        Set(ByVal val As CheckBox)
            cbAbilitaOrario = val
        End Set
    End Property

    Public Property StSogg() As TextBox
        Get
            Return tbStSogg
        End Get
        Set(ByVal val As TextBox)
            tbStSogg = val
        End Set
    End Property

    Public Property StForRT() As TextBox
        Get
            Return tbStForRT
        End Get
        Set(ByVal val As TextBox)
            tbStForRT = val
        End Set
    End Property


    Public Property StForDL() As TextBox
        Get
            Return tbStForDL
        End Get
        Set(ByVal val As TextBox)
            tbStForDL = val
        End Set
    End Property
    Public Property Porta() As NumericUpDown
        Get
            Return nudPorta
        End Get
        Set(ByVal val As NumericUpDown)
            nudPorta = val
        End Set
    End Property

    Public Property AbilitaCredenziali() As CheckBox
        Get
            Return cbAbilitaCredenziali
        End Get
        Set(ByVal val As CheckBox)
            cbAbilitaCredenziali = val
        End Set
    End Property

    Public Property NomeUtente() As TextBox
        Get
            Return tbNomeUtente
        End Get
        Set(ByVal val As TextBox)
            tbNomeUtente = val
        End Set
    End Property

    Public Property Password() As TextBox
        Get
            Return tbPassword
        End Get
        Set(ByVal val As TextBox)
            tbPassword = val
        End Set
    End Property


    Public Property Dominio() As TextBox
        Get
            Return tbDominio
        End Get
        Set(ByVal val As TextBox)
            tbDominio = val
        End Set
    End Property

#End Region

    'Gestione multilingua
    Private mErrCar As String = "Errore nel caricamento della configurazione mail. "
    Private mErrSalva As String = "Errore nel salvataggio della configurazione mail. "

    ''' <summary>
    ''' mElInd is handed to the base as StringElimina; mIndPres is shown only when a new or copied
    ''' address matches an entry that is still active.
    ''' </summary>
    Private mElInd As String = "Elimina l'indirizzo?"
    Private mIndPres As String = "Indirizzo già presente nella configurazione"

#Region "Load Save"
    ''' <summary>
    ''' When the base load fails, Exit Function leaves the default False as the result and the
    ''' controls keep their old contents.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        Dim ret As Boolean = MyBase.CaricaDati()
        If Not ret Then
            Exit Function
        Else
            tbSMTP.Text = MyTableColl.ServerSMTP
            tbIndMitt.Text = MyTableColl.SenderAccount
            tbSoggetto.Text = MyTableColl.Soggetto
            tbCorpo.Text = MyTableColl.Body

            ' NumericUpDown raises ArgumentOutOfRangeException if the stored port lies outside the
            ' control's Minimum and Maximum.
            nudPorta.Value = MyTableColl.ServerPort
            tbStSogg.Text = MyTableColl.StSogg
            tbStForRT.Text = MyTableColl.StForRT
            tbStForDL.Text = MyTableColl.StForDL

            cbAbilitaOrario.Checked = MyTableColl.AbilitaOrario

            cbAbilitaCredenziali.Checked = MyTableColl.AbilitaCredenziali
            tbNomeUtente.Text = MyTableColl.UserName
            tbPassword.Text = MyTableColl.Password
            tbDominio.Text = MyTableColl.Domain

            ' Setting Checked to its current value raises no CheckedChanged, so the credential
            ' fields are enabled or disabled explicitly here.
            AbilitaCampiCred(cbAbilitaCredenziali.Checked)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' MySalva runs first so the base save works on the updated collection and sees mMod.
    ''' </summary>
    Public Overrides Sub Salva(ByVal e As System.EventArgs)
        MySalva()
        MyBase.Salva(e)
    End Sub

    ''' <summary>
    ''' mMod is only ever set to True here, never cleared. Because text is trimmed before comparing,
    ''' a stored "smtp.x" against " smtp.x " counts as unchanged. The write-back below happens
    ''' whether or not anything differed.
    ''' </summary>
    Private Sub MySalva()
        If MyTableColl.ServerSMTP <> tbSMTP.Text.Trim Then mMod = True
        If MyTableColl.SenderAccount <> tbIndMitt.Text.Trim Then mMod = True
        If MyTableColl.Soggetto <> tbSoggetto.Text.Trim Then mMod = True
        If MyTableColl.Body <> tbCorpo.Text.Trim Then mMod = True

        If MyTableColl.ServerPort <> nudPorta.Value Then mMod = True
        If MyTableColl.AbilitaOrario <> cbAbilitaOrario.Checked Then mMod = True

        If MyTableColl.AbilitaCredenziali <> cbAbilitaCredenziali.Checked Then mMod = True
        If MyTableColl.UserName <> tbNomeUtente.Text.Trim Then mMod = True
        If MyTableColl.Password <> tbPassword.Text.Trim Then mMod = True
        If MyTableColl.Domain <> tbDominio.Text.Trim Then mMod = True

        If MyTableColl.StSogg <> tbStSogg.Text.Trim Then mMod = True
        If MyTableColl.StForRT <> tbStForRT.Text.Trim Then mMod = True
        If MyTableColl.StForDL <> tbStForDL.Text.Trim Then mMod = True

        MyTableColl.ServerSMTP = tbSMTP.Text.Trim
        MyTableColl.SenderAccount = tbIndMitt.Text.Trim
        MyTableColl.Soggetto = tbSoggetto.Text.Trim
        MyTableColl.Body = tbCorpo.Text.Trim
        MyTableColl.ServerPort = CInt(nudPorta.Value)
        MyTableColl.AbilitaOrario = cbAbilitaOrario.Checked

        MyTableColl.AbilitaCredenziali = cbAbilitaCredenziali.Checked
        MyTableColl.UserName = tbNomeUtente.Text.Trim
        MyTableColl.Password = tbPassword.Text.Trim
        MyTableColl.Domain = tbDominio.Text.Trim

        MyTableColl.StSogg = tbStSogg.Text.Trim
        MyTableColl.StForRT = tbStForRT.Text.Trim
        MyTableColl.StForDL = tbStForDL.Text.Trim
    End Sub

    ''' <summary>
    ''' Closing also pulls the control values into the collection and updates mMod before the base
    ''' closing logic runs.
    ''' </summary>
    Public Overrides Sub BaseFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MySalva()
        MyBase.BaseFormClosing(e)
    End Sub

#End Region

#Region "Grid"
    ''' <summary>
    ''' Inactive entries are not added and return -1. Added rows return 0 when the address equals
    ''' str and 1 otherwise, so the caller can tell which row matches.
    ''' </summary>
    Protected Overrides Function AddToGrid(ByVal myObj As cSingleMail, ByVal str As String) As Integer
        With myObj
            If .Attivo Then
                mDgw.Rows.Add(.Indirizzo, .Nome)
                If myObj.Indirizzo = str Then Return 0 Else Return 1
            Else
                Return -1
            End If
        End With
    End Function
#End Region

#Region "Gestione Custom"
    'Custom Nuovo e modifica

    Protected Overrides Sub CustomNuovoOk(ByVal fNI As fMailDlg)
        Dim Inserisci As Boolean = False

        Dim myMail As New cSingleMail

        myMail = fNI.CustomObj

        ' Tipi is looked up by address. If the existing entry is active, the user is told and
        ' nothing is inserted. If it is inactive, its ID is kept and the old entry is removed
        ' before the new one is inserted.
        If Me.MyTableColl.Tipi.Contains(myMail.Indirizzo) Then
            Dim OldMail As cSingleMail = Me.MyTableColl.Tipi.Item(myMail.Indirizzo)
            If OldMail.Attivo Then
                MsgBox(mIndPres, MsgBoxStyle.Information, mMsgBoxTitle)
            Else
                myMail.ID = OldMail.ID
                Inserisci = True
                Me.MyTableColl.Tipi.Remove(OldMail.Indirizzo)
            End If
        Else
            ' A fresh address gets Count + 1; with three entries, inactive ones included, the new
            ' ID is 4.
            myMail.ID = MyTableColl.Tipi.Count + 1
            Inserisci = True
        End If


        If Inserisci Then
            mMod = True
            MyTableColl.Inserisci(myMail)
        End If
        ' The grid and status are refreshed whether or not the address was inserted.
        RefreshGrid()
        StatusLabel.Text = mPronto
    End Sub


    ''' <summary>
    ''' A copy goes through the same duplicate and reuse checks as a new address.
    ''' </summary>
    Protected Overrides Sub CustomCopiaOk(ByVal fNI As fMailDlg)
        CustomNuovoOk(fNI)
    End Sub

    'Custom Elimina
    Protected Overrides Sub CustomEliminato(ByVal myObj As cSingleMail)
        myObj.Attivo = False
        Me.RefreshGrid()
        Me.StatusLabel.Text = mPronto
        mMod = True
    End Sub

    ''' <summary>
    ''' The dialog receives the current schedule checkbox state after the base has prepared it.
    ''' </summary>
    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As cSingleMail, ByVal fNI As fMailDlg)
        MyBase.CustomNuovo(MyCollObj, fNI)
        fNI.AbilitaOrario = cbAbilitaOrario.Checked
    End Sub

    ''' <summary>
    ''' The checkbox state is passed on only when the base accepted the modify request.
    ''' </summary>
    Protected Overrides Function CustomModifica(ByVal MyCollObj As cSingleMail, ByVal fNI As fMailDlg) As Boolean
        Dim ret As Boolean = MyBase.CustomModifica(MyCollObj, fNI)
        If ret Then
            fNI.AbilitaOrario = cbAbilitaOrario.Checked
        End If
        Return ret
    End Function

    Protected Overrides Sub CustomCopia(ByVal MyCollObj As cSingleMail, ByVal fNI As fMailDlg)
        MyBase.CustomCopia(MyCollObj, fNI)
        fNI.AbilitaOrario = cbAbilitaOrario.Checked
    End Sub

#End Region

    'Abilitazione Credenziali
    Private Sub cbAbilitaCredenziali_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cbAbilitaCredenziali.CheckedChanged
        ' Credential fields follow the checkbox whenever the user toggles it.
        AbilitaCampiCred(cbAbilitaCredenziali.Checked)
    End Sub
    ''' <summary>
    ''' Username, password and domain share one enabled state.
    ''' </summary>
    Private Sub AbilitaCampiCred(ByVal Ab As Boolean)
        tbNomeUtente.Enabled = Ab
        tbPassword.Enabled = Ab
        tbDominio.Enabled = Ab
    End Sub

#Region "Multilingua"
    ''' <summary>
    ''' When an entry or the section is missing, CercaVoce's default keeps the current text. The
    ''' base strings are reassigned in every case so they match the fields.
    ''' </summary>
    Public Overrides Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        MyBase.UpdateLanguage(Lang)
        Me.MyTableColl.UpdateLanguage(Lang)
        If Lang.SetSection("fMailConfClass") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)

            mElInd = Lang.CercaVoce("ElInd", mElInd)
            mIndPres = Lang.CercaVoce("IndPres", mIndPres)
        End If
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElInd
    End Sub
#End Region

    ''' <summary>
    ''' The Italian defaults are pushed to the base here, so error and delete messages have text
    ''' before any UpdateLanguage call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElInd
    End Sub

End Class
