' Edits one SMS recipient, with its number, name, groups and optional schedule, in a modal dialog.
' The caller first sets CustomObj, ListaGruppi, Utente, AbilitaOrario and optionally
' UpdateLanguage, then calls MyShowDialog. The Load handler copies the record into the text boxes,
' the group control and the schedule control. OK validates the input and writes it back into that
' same record, so the caller reads the result from CustomObj or SingleSms after DialogResult.OK.
Imports ClassiBase
Imports GestioneUtenti
Public Class fSmsDlg
    Implements IMyDlgFormGroup(Of cSingleSms, cListaGruppi, cUtente)
    ''' <summary>
    ''' SingleSms and CustomObj both expose this field, and a successful OK changes this object in
    ''' place.
    ''' </summary>
    Private mSingleSms As New cSingleSms
    Private mUtente As New cUtente
    ''' <summary>
    ''' This field has no default instance, so it must be set before the form loads, because Load
    ''' and ValidaCampi both read AbilitaGruppi.
    ''' </summary>
    Private mListaGruppi As cListaGruppi
    Private mAbilitaOrario As Boolean
    Private mNuovo As Boolean = True

    ''' <summary>
    ''' These are default messages and titles, which UpdateLanguage may replace.
    ''' </summary>
    Private mNumNullo As String = "Il Numero non può essere vuoto"
    Private mNumGr As String = "Il numero deve avere almeno un gruppo di appartenenza"
    Private mNuovoNum As String = "Nuovo Numero"
    Private mModificaNum As String = "Modifica Numero"
    Public Property SingleSms() As cSingleSms
        Get
            Return Me.mSingleSms
        End Get
        Set(ByVal value As cSingleSms)
            Me.mSingleSms = value
        End Set
    End Property


    Public Property Utente() As cUtente Implements ClassiBase.IMyDlgFormGroup(Of cSingleSms, cListaGruppi, cUtente).Utente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property
    Public Property ListaGruppi() As cListaGruppi Implements ClassiBase.IMyDlgFormGroup(Of cSingleSms, cListaGruppi, cUtente).ListaGruppi
        Get
            Return mListaGruppi
        End Get
        Set(ByVal value As cListaGruppi)
            mListaGruppi = value
            ' The group control receives the same list object, so both share one instance.
            Me.ctlGruppi.ListaGruppi = Me.mListaGruppi
        End Set
    End Property

    Public Property AbilitaOrario() As Boolean
        Get
            Return Me.mAbilitaOrario
        End Get
        Set(ByVal value As Boolean)
            Me.mAbilitaOrario = value
        End Set
    End Property


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' When validation fails, a message has already been shown and the dialog stays open.
        If ValidaCampi() Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public Function MyShowDialog(ByVal iNuovo As Boolean) As System.Windows.Forms.DialogResult Implements IMyDlgFormGroup(Of cSingleSms, cListaGruppi, cUtente).MyShowDialog
        ' This is stored before ShowDialog because the Load handler reads it to choose the title
        ' and the field handling.
        mNuovo = iNuovo

        Return Me.ShowDialog()
    End Function


    Private Function ValidaCampi() As Boolean
        ' The result is set through the function name, so reaching the end without an early return
        ' yields True after the values are copied.
        ValidaCampi = True
        If Trim(tbNumero.Text) = "" Then
            MsgBox(mNumNullo, MsgBoxStyle.Information, Me.Text)

            Return False
        End If
        ' Groups are required only when the list enables them, and the record's Gruppi is replaced
        ' only when at least one is selected.
        If Me.mListaGruppi.AbilitaGruppi Then
            If Me.ctlGruppi.GruppiModificati.Count = 0 Then
                MsgBox(mNumGr, MsgBoxStyle.Information, Me.Text)

                Return False
            Else
                Me.mSingleSms.Gruppi = Me.ctlGruppi.GruppiModificati
            End If

        End If
        mSingleSms.Numero = tbNumero.Text.Trim
        mSingleSms.Nome = tbNome.Text.Trim
        ' PrendiValori runs before Orario is read so the grid's current values are collected, and
        ' the schedule is left untouched when disabled.
        If mAbilitaOrario Then
            myOrario.PrendiValori()
            mSingleSms.Orario = myOrario.Orario
        End If

    End Function

    Private Sub fSmsDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' There are three cases: a new record with an empty number leaves the boxes as designed; a
        ' new record with a number keeps the name but clears the number; an edit fills both boxes.
        If mNuovo And Me.mSingleSms.Numero = "" Then
            Me.Text = Me.mNuovoNum
        Else
            If mNuovo Then
                Me.Text = Me.mNuovoNum
                Me.mSingleSms.Numero = ""
            Else
                Me.Text = Me.mModificaNum
            End If

            Me.tbNumero.Text = Me.mSingleSms.Numero
            Me.tbNome.Text = Me.mSingleSms.Nome
        End If
        If Me.mListaGruppi.AbilitaGruppi Then
            Me.ctlGruppi.Enabled = True
        Else
            Me.ctlGruppi.Enabled = False
        End If

        ' RefreshCtl runs last so the control redraws with the groups and user already assigned.
        ctlGruppi.Gruppi = mSingleSms.Gruppi
        ctlGruppi.CtlUtente = True
        ctlGruppi.Utente = Me.mUtente
        ctlGruppi.RefreshCtl()
        If Me.mAbilitaOrario Then
            Me.myOrario.Enabled = True
        Else
            Me.myOrario.Enabled = False
        End If
        ' The schedule is loaded into the grid even when the control is disabled.
        Me.myOrario.Orario = Me.mSingleSms.Orario
        Me.myOrario.AggiornaGrid()
        Me.tbNumero.Select()

    End Sub

    Public Property CustomObj() As cSingleSms Implements IMyDlgFormGroup(Of InvioSms.cSingleSms, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).CustomObj
        Get
            Return mSingleSms
        End Get
        Set(ByVal value As cSingleSms)
            mSingleSms = value
        End Set
    End Property
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements IMyDlgFormGroup(Of cSingleSms, cListaGruppi, cUtente).UpdateLanguage

        ' Each lookup falls back to the current text, so missing keys keep the existing wording.
        If Lang.SetSection("fSmsDlg") Then
            mNumNullo = Lang.CercaVoce("NumNullo", mNumNullo)
            mNumGr = Lang.CercaVoce("NumGr", mNumGr)
            mNuovoNum = Lang.CercaVoce("NuovoNum", mNuovoNum)
            mModificaNum = Lang.CercaVoce("ModificaNum", mModificaNum)

            Me.GroupBox1.Text = Lang.CercaVoce("GroupBox1", GroupBox1.Text)
            Me.Label1.Text = Lang.CercaVoce("label1", Label1.Text)
            Me.Label2.Text = Lang.CercaVoce("label2", Label2.Text)
        End If
        If Lang.SetSection("Generali") Then
            Me.Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)

        End If
        ' The child controls are translated even when neither section is found.
        Me.ctlGruppi.UpdateLanguage(Lang)
        Me.myOrario.UpdateLanguage(Lang)
    End Sub
End Class
