''' <summary>
''' Dialog for creating or editing one mail entry, a cSingleMail with an address, a description,
''' optional group membership and an optional schedule. The caller sets CustomObj, ListaGruppi,
''' Utente and AbilitaOrario, then calls MyShowDialog with the new-or-edit flag. The Load handler
''' copies the object into the controls, and OK validates the fields and writes them back into that
''' same object before closing. ListaGruppi must be set before showing, because both Load and
''' validation read AbilitaGruppi from it.
''' </summary>
Public Class fMailDlg
    Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente)


    ''' <summary>
    ''' The object being edited; OK writes the user's values into it in place, so the caller reads
    ''' the result through CustomObj.
    ''' </summary>
    Private mSingleMail As New cSingleMail()
    Private mUtente As New GestioneUtenti.cUtente()
    Private mListaGruppi As GestioneUtenti.cListaGruppi
    Private mAbilitaOrario As Boolean
    Private mNuovo As Boolean = True

    ''' <summary>
    ''' Default messages and titles in Italian; UpdateLanguage may replace them with translated
    ''' text.
    ''' </summary>
    Private mIndNullo As String = "L'indirizzo non può essere vuoto"
    Private mIndGr As String = "L'indirizzo deve avere almeno un gruppo di appartenenza"
    Private mNuovaMail As String = "Nuova Mail"
    Private mModificaMail As String = "Modifica Mail"

    Property Utente() As GestioneUtenti.cUtente Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).Utente
        Get
            Utente = mUtente
        End Get
        Set(ByVal value As GestioneUtenti.cUtente)
            mUtente = value
        End Set
    End Property

    Property ListaGruppi() As GestioneUtenti.cListaGruppi Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).ListaGruppi
        Get
            ListaGruppi = mListaGruppi
        End Get
        Set(ByVal value As GestioneUtenti.cListaGruppi)
            mListaGruppi = value
            ' The list is passed to the groups control as soon as it is assigned, so this setter
            ' needs the form's controls to exist already.
            Me.ctlGruppi.ListaGruppi = mListaGruppi
        End Set
    End Property

    Property AbilitaOrario() As Boolean
        Get
            AbilitaOrario = mAbilitaOrario
        End Get
        Set(ByVal value As Boolean)
            mAbilitaOrario = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' When validation fails the dialog stays open, so the user can correct the fields.
        If Me.ValidaCampi Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when the trimmed address is not empty and, if groups are enabled, at least
    ''' one group is selected. On success it also copies the control values into mSingleMail. For
    ''' example, an address of "   " trims to "", which shows mIndNullo and returns False.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        ValidaCampi = True
        If Trim(Me.tbMail.Text) = "" Then
            MsgBox(mIndNullo, MsgBoxStyle.Information, Me.Text)
            ValidaCampi = False
        Else
            If Me.mListaGruppi.AbilitaGruppi Then
                If Me.ctlGruppi.GruppiModificati.Count = 0 Then
                    MsgBox(mIndGr, MsgBoxStyle.Information, Me.Text)
                    ValidaCampi = False
                    Exit Function
                End If
                ' The selected groups are copied only when groups are enabled; otherwise the
                ' object keeps the groups it already had.
                Me.mSingleMail.Gruppi = Me.ctlGruppi.GruppiModificati
            End If
            ' The address and description are stored only after the group check has passed, so a
            ' refused entry leaves the object unchanged.
            Me.mSingleMail.Indirizzo = Me.tbMail.Text.Trim
            Me.mSingleMail.Nome = Me.tDescr.Text.Trim
            If mAbilitaOrario Then
                ' The schedule is collected and stored only when AbilitaOrario is set, so a
                ' disabled schedule leaves the object's Orario unchanged.
                Me.myOrario.PrendiValori()
                Me.mSingleMail.Orario = Me.myOrario.Orario
            End If
        End If
    End Function

    Private Sub fMailDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For a new entry with an address, such as "a@b", the object's address is cleared and the
        ' description is kept, so the entry acts as a template. For a new entry with an empty
        ' address, the fields keep their designer text. For an edit, both fields are filled from
        ' the object.
        If mNuovo And Me.mSingleMail.Indirizzo = "" Then
            Me.Text = mNuovaMail
        Else
            If mNuovo Then
                Me.Text = mNuovaMail
                Me.mSingleMail.Indirizzo = ""
            Else
                Me.Text = mModificaMail
            End If
            Me.tbMail.Text = Me.mSingleMail.Indirizzo
            Me.tDescr.Text = Me.mSingleMail.Nome
        End If
        'gestione gruppi
        If Me.mListaGruppi.AbilitaGruppi Then
            Me.ctlGruppi.Enabled = True
        Else
            Me.ctlGruppi.Enabled = False
        End If
        ' RefreshCtl comes after the groups, the user and the CtlUtente flag are set, so the
        ' control redraws with all of them.
        Me.ctlGruppi.Gruppi = Me.mSingleMail.Gruppi
        Me.ctlGruppi.CtlUtente = True
        Me.ctlGruppi.Utente = Me.mUtente
        Me.ctlGruppi.RefreshCtl()
        'gestione orario
        If mAbilitaOrario Then
            Me.myOrario.Enabled = True
        Else
            Me.myOrario.Enabled = False
        End If
        ' The object's schedule is loaded even when the control is disabled, so it is still shown.
        Me.myOrario.Orario = Me.mSingleMail.Orario
        Me.myOrario.AggiornaGrid()

        Me.tbMail.Select()

    End Sub

    Property CustomObj() As cSingleMail Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).CustomObj
        Get
            CustomObj = Me.mSingleMail
        End Get
        Set(ByVal Value As cSingleMail)
            Me.mSingleMail = Value
        End Set
    End Property


    Public Function MyShowDialog(ByVal iNuovo As Boolean) As System.Windows.Forms.DialogResult Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).MyShowDialog
        ' mNuovo must be set before ShowDialog, because the Load handler reads it; a plain
        ' ShowDialog call uses the default of True.
        Me.mNuovo = iNuovo
        MyShowDialog = Me.ShowDialog()
    End Function

    Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.IMyDlgFormGroup(Of cSingleMail, GestioneUtenti.cListaGruppi, GestioneUtenti.cUtente).UpdateLanguage
        ' CercaVoce receives the current text as its fallback, so a missing entry leaves the
        ' existing text in place. The child controls translate themselves afterwards.
        If Lang.SetSection("fMailDlg") Then
            Me.mIndNullo = Lang.CercaVoce("IndNullo", Me.mIndNullo)
            Me.mIndGr = Lang.CercaVoce("IndGr", Me.mIndGr)
            Me.mNuovaMail = Lang.CercaVoce("NuovaMail", Me.mNuovaMail)
            Me.mModificaMail = Lang.CercaVoce("ModificaMail", Me.mModificaMail)


            Me.GroupBox1.Text = Lang.CercaVoce("GroupBox1", Me.GroupBox1.Text)
            Me.Label1.Text = Lang.CercaVoce("label1", Me.Label1.Text)
            Me.Label2.Text = Lang.CercaVoce("label2", Me.Label2.Text)
        End If
        If Lang.SetSection("Generali") Then
            Me.Cancel_Button.Text = Lang.CercaVoce("bCancel", Me.Cancel_Button.Text)
        End If
        Me.ctlGruppi.UpdateLanguage(Lang)
        Me.myOrario.UpdateLanguage(Lang)
    End Sub


End Class
