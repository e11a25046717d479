' Lets the user create or edit a maintenance or calibration deadline bound to an input or output
' channel, working on a cScadenza handed in through CustomObj. The caller sets ConnectionString,
' Utente and AbilitaGruppi, may call UpdateLanguage, then calls MyShowDialog. On load, the form
' reads the input and output lists from the database and fills the type combos. Choosing a probe
' type rebuilds the ID list, filtered by the user's groups when that is enabled. OK writes the
' fields back into the same cScadenza instance only when an ID is present.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports GestioneUtenti

Public Class ScadenzaDlg
    Implements ClassiBase.ILanguage
    Implements ClassiBase.IMyDlgForm(Of cScadenza)

    ''' <summary>
    ''' Shortens a four-digit year to two digits, so a pattern of "dd/MM/yyyy" becomes "dd/MM/yy".
    ''' Load then appends the time part.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mConnectionString As String
    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite
    Private mUtente As New cUtente
    Private mAbilitaGruppi As Boolean


    ''' <summary>
    ''' This is the object being edited. OK writes into this same instance, so the caller sees the
    ''' changes through CustomObj.
    ''' </summary>
    Private mScad As New cScadenza
    Private mNuovo As Boolean = True

#Region "Proprietà Esterne"
    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal value As String)
            mConnectionString = value
        End Set
    End Property

    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
    End Property

    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' If validation fails, the dialog stays open and mScad is left untouched.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ValidaCampi() Then
            mScad.ID = cbID.Text
            ' The combo indexes are stored as the enum values. Load instead maps each enum value
            ' to an index explicitly.
            mScad.TipoSonda = cbTipoVar.SelectedIndex
            mScad.TipoScadenza = cbTipoIntervento.SelectedIndex
            mScad.Tempo = dtpTempo.Value

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the ID is checked. The type combos and the date picker always hold a value.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        ValidaCampi = True

        If cbID.Text = "" Then
            MsgBox(mIDNull, MsgBoxStyle.Exclamation, mMsgBoxCap)
            ValidaCampi = False
        End If

    End Function

    Private Sub ScadenzaDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        dtpTempo.CustomFormat = mDateFormat & " HH:mm:ss"

        ' Carica dati ingressi disponibili
        mListaIngressi.ConnectionString = mConnectionString
        ' Both lists must be loaded before cbTipoVar gets an index, because that selection fires
        ' cbTipoVar_SelectedIndexChanged, which reads them.
        mListaIngressi.CaricaDati()

        ' Carica dati uscite disponibili
        mListaUscite.ConnectionString = mConnectionString
        mListaUscite.CaricaDati()

        ' Tipi di Scadenza
        cbTipoIntervento.Items.Clear()
        For i = 0 To StringaTipoScadenza.Length - 1
            ' Empty strings are skipped, so a combo index may not match the position in
            ' StringaTipoScadenza.
            If StringaTipoScadenza(i) <> "" Then
                cbTipoIntervento.Items.Add(StringaTipoScadenza(i))
            End If
        Next
        cbTipoIntervento.SelectedIndex = 0

        ' Tipi di Sonda
        cbTipoVar.Items.Clear()
        For i = 0 To StringaTipoSonda.Length - 1
            cbTipoVar.Items.Add(StringaTipoSonda(i))
        Next
        ' The list was just cleared, so this change from -1 to 0 raises SelectedIndexChanged and
        ' fills cbID.
        cbTipoVar.SelectedIndex = 0


        ' There are three cases. A new deadline with Num = 0 starts blank at the current time. A
        ' new deadline with Num <> 0 is prefilled from mScad but stays editable. An edit shows
        ' mScad with only the time changeable.
        If mNuovo And mScad.Num = 0 Then
            Me.Text = mNuovaScadenza
            dtpTempo.Value = Now
            cbTipoVar.Enabled = True
            cbID.Enabled = True
            cbTipoIntervento.Enabled = True
        Else
            If mNuovo Then
                Me.Text = mNuovaScadenza
                cbTipoVar.Enabled = True
                cbID.Enabled = True
                cbTipoIntervento.Enabled = True
            Else
                Me.Text = mModificaScadenza
                cbTipoVar.Enabled = False
                cbID.Enabled = False
                cbTipoIntervento.Enabled = False
            End If

            dtpTempo.Value = mScad.Tempo
            Select Case mScad.TipoSonda
                Case TIPO_SONDA.TS_INPUT
                    cbTipoVar.SelectedIndex = 0
                Case TIPO_SONDA.TS_OUTPUT
                    ' When index 1 is set here, the ID list is rebuilt for outputs, and mScad.ID
                    ' is reselected because Num <> 0.
                    cbTipoVar.SelectedIndex = 1
            End Select

            Select Case mScad.TipoScadenza
                Case cScadenza.TIPO_SCADENZA.TS_CALIBR_SCAD
                    cbTipoIntervento.SelectedIndex = 1
                Case cScadenza.TIPO_SCADENZA.TS_MANUT_SCAD
                    cbTipoIntervento.SelectedIndex = 0
            End Select
        End If
    End Sub

    Private Sub cbTipoVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoVar.SelectedIndexChanged
        ' The ID list is rebuilt from scratch on every probe type change.
        cbID.Items.Clear()
        Select Case cbTipoVar.SelectedIndex
            Case 0
                Dim objMan As cMainIngresso
                For Each objMan In Me.mListaIngressi.Tipi.Values
                    If mAbilitaGruppi Then
                        ' With groups enabled, only channels whose groups the current user belongs
                        ' to are listed.
                        If mUtente.AppartieneForza(objMan.Gruppi) Then
                            cbID.Items.Add(objMan.ID)
                        End If
                    Else
                        cbID.Items.Add(objMan.ID)
                    End If
                Next
            Case 1
                Dim objOut As cUscita
                For Each objOut In Me.mListaUscite.Tipi.Values
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(objOut.Gruppi) Then
                            cbID.Items.Add(objOut.ID)
                        End If
                    Else
                        cbID.Items.Add(objOut.ID)
                    End If
                Next
        End Select

        ' Num = 0 marks a deadline not yet saved, so the first available ID is proposed. An empty
        ' list clears both text and selection, which makes ValidaCampi reject OK.
        If mScad.Num = 0 Then
            If cbID.Items.Count > 0 Then
                cbID.SelectedIndex = 0
            Else
                cbID.Text = ""
                cbID.SelectedIndex = -1
            End If
        Else
            cbID.SelectedItem = mScad.ID
        End If
    End Sub

#Region "Interfaccia IMyDlgForm"
    Property CustomObj() As cScadenza Implements IMyDlgForm(Of cScadenza).CustomObj
        Get
            CustomObj = mScad
        End Get
        Set(ByVal value As cScadenza)
            mScad = value
        End Set
    End Property

    ''' <summary>
    ''' mNuovo is set before ShowDialog, because the Load handler reads it.
    ''' </summary>
    Function MyShowDialog(ByVal iNuovo As Boolean) As System.Windows.Forms.DialogResult Implements IMyDlgForm(Of cScadenza).MyShowDialog
        mNuovo = iNuovo
        MyShowDialog = ShowDialog()
    End Function
#End Region

#Region "Interfaccia ILanguage"
    ''' <summary>
    ''' These are the Italian defaults. UpdateLanguage overrides them, and it must run before
    ''' showing the dialog for the title to be translated.
    ''' </summary>
    Dim mIDNull As String = "L'ID dell'Ingresso/Uscita non può essere nullo"
    Dim mMsgBoxCap As String = "Attenzione"
    Dim mNuovaScadenza As String = "Nuova Scadenza"
    Dim mModificaScadenza As String = "Modifica Scadenza"

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Each lookup passes the current text as the fallback, so missing entries keep the
        ' existing wording.
        If Lang.SetSection("ScadenzaDlg") Then
            mIDNull = Lang.CercaVoce("IDNull", mIDNull)
            mNuovaScadenza = Lang.CercaVoce("NuovaScadenza", mNuovaScadenza)
            mModificaScadenza = Lang.CercaVoce("ModificaScadenza", mModificaScadenza)

            lInter.Text = Lang.CercaVoce("lInter", lInter.Text)
            lTipoVar.Text = Lang.CercaVoce("lTipoVar", lTipoVar.Text)
            lID.Text = Lang.CercaVoce("lID", lID.Text)
            lTempo.Text = Lang.CercaVoce("lTempo", lTempo.Text)
        End If
        ' The message box caption and the Cancel label come from the shared section, not the
        ' dialog's own one.
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        End If
    End Sub
#End Region
End Class
