' A dialog that lets a user pick an input or output channel, view its enabled, maintenance and
' calibration flags, and request a change to the maintenance or calibration flag. On load it reads
' both channel lists using ConnectionString and fills the type combo. Picking a type refills the
' ID combo, filtered by the user's groups when AbilitaGruppi is set. Picking an ID copies the
' channel's flags into the checkboxes and remembers the original values. On OK, each flag that
' differs from its original becomes a cStato in StatoManut or StatoCal, which the caller reads
' after DialogResult.OK.
Imports GestioneUtenti
Imports ConfigurazioneCanali
Imports ClassiBase

Public Class fCambiaStato
    Implements ILanguage

    Private mConnectionString As String
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite
    Private mUtente As New cUtente
    Private mAbilitaGruppi As Boolean

    Private mStatoManut As cStato = Nothing
    Private mStatoCal As cStato = Nothing

    ''' <summary>
    ''' Values of the selected channel's maintenance and calibration flags as loaded, set in SelID
    ''' and compared with the checkboxes in OK_Button_Click to detect a change.
    ''' </summary>
    Private iManut As Boolean
    Private iCalibr As Boolean

    ''' <summary>
    ''' Italian default texts, replaced by UpdateLanguage when the language file has matching
    ''' entries.
    ''' </summary>
    Private mModSt As String = "Modificare lo stato?"
    Private mIDNull As String = "L'ID dell'Ingresso/Uscita non può essere nullo"

    Private mMsgBoxTitle As String = "Ralravik Telecontrollo"


    ''' <summary>
    ''' Must be set before the form loads, because the Load handler passes it to both channel lists
    ''' before reading them.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            mConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' The user's level decides which checkboxes can be edited, and its groups filter the ID list
    ''' when AbilitaGruppi is True.
    ''' </summary>
    Public Property Utente() As cUtente
        Get
            Return mUtente
        End Get
        Set(ByVal Value As cUtente)
            mUtente = Value
        End Set
    End Property

    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaGruppi = Value
        End Set
    End Property

    ''' <summary>
    ''' Result for the maintenance flag: replaced only when OK is confirmed with a changed
    ''' maintenance checkbox, otherwise it keeps its previous value (Nothing unless the caller set
    ''' it).
    ''' </summary>
    Public Property StatoManut() As cStato
        Get
            Return mStatoManut
        End Get
        Set(ByVal Value As cStato)
            mStatoManut = Value
        End Set
    End Property

    Public Property StatoCal() As cStato
        Get
            Return mStatoCal
        End Get
        Set(ByVal Value As cStato)
            mStatoCal = Value
        End Set
    End Property

#Region "Eventi Form"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Cambiamenti As Boolean
        ' Previous results are saved so they can be restored if the user answers No, leaving the
        ' dialog open with the earlier results intact.
        Dim PrecManut As cStato = mStatoManut
        Dim PrecCal As cStato = mStatoCal
        If ValidaCampi() Then
            ' Example: a channel loaded with InManutenzione False, and the user ticks Maintenance;
            ' False <> True, so a new cStato with Valore True is built, while an untouched
            ' calibration box leaves mStatoCal as it was.
            If iManut <> cbManut.Checked Then
                Cambiamenti = True
                mStatoManut = New cStato
                mStatoManut.ID = cbID.SelectedItem.ToString
                ' The type combo's index is stored directly, 0 for inputs and 1 for outputs,
                ' matching how cbTipoVar_SelectedIndexChanged interprets it.
                mStatoManut.TipoSonda = cbTipoVar.SelectedIndex
                mStatoManut.Campo = cStato.TIPO_CAMPO.TC_MANUTENZIONE
                mStatoManut.Valore = cbManut.Checked
            End If
            If iCalibr <> cbCalibr.Checked Then
                Cambiamenti = True
                mStatoCal = New cStato
                mStatoCal.ID = cbID.SelectedItem.ToString
                mStatoCal.TipoSonda = cbTipoVar.SelectedIndex
                mStatoCal.Campo = cStato.TIPO_CAMPO.TC_CALIBRAZIONE
                mStatoCal.Valore = cbCalibr.Checked
            End If
            ' With nothing changed the dialog still closes with OK, but both results keep their
            ' previous values.
            If Cambiamenti Then
                If MsgBox(mModSt, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, mMsgBoxTitle) = MsgBoxResult.Yes Then
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    mStatoManut = PrecManut
                    mStatoCal = PrecCal
                End If
            Else
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Function ValidaCampi() As Boolean

        ' Starts as True, so the only failing case is an empty ID text, which shows a warning and
        ' returns False.
        ValidaCampi = True

        If cbID.Text = "" Then
            MsgBox(mIDNull, MsgBoxStyle.Exclamation, mMsgBoxTitle)
            Return False
        End If

    End Function

    Private Sub fCambiaStato_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iCont As Integer

        ' Both lists are read once here, and later selections only look up entries already in
        ' memory.
        mListaIngressi.ConnectionString = mConnectionString
        mListaIngressi.CaricaDati()
        mListaUscite.ConnectionString = mConnectionString
        mListaUscite.CaricaDati()

        With cbTipoVar.Items

            .Clear()

            ' The order of these entries matters, because index 0 is handled as inputs and index 1
            ' as outputs throughout this form.
            For iCont = 0 To StringaTipoSonda.Length - 1
                .Add(StringaTipoSonda(iCont))
            Next

        End With

        ' Clear left the index at -1, so setting 0 raises SelectedIndexChanged, which fills the ID
        ' list for inputs.
        cbTipoVar.SelectedIndex = 0

    End Sub

#End Region

    ''' <summary>
    ''' With Ab True, the user's level decides which boxes are enabled, and a level not listed here
    ''' leaves both boxes as they were. With Ab False, both boxes are disabled.
    ''' </summary>
    Private Sub AbilitaCheckBox(ByVal Ab As Boolean)

        If Ab Then
            Select Case mUtente.Livello

                Case cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, _
                cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE, _
                cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE

                    cbManut.Enabled = True
                    cbCalibr.Enabled = True

                Case cUtente.LIVELLO_UTENTE.LU_MANUTENTORE

                    cbManut.Enabled = True
                    cbCalibr.Enabled = False

                Case cUtente.LIVELLO_UTENTE.LU_CALIBRATORE

                    cbManut.Enabled = False
                    cbCalibr.Enabled = True

            End Select
        Else
            cbManut.Enabled = False
            cbCalibr.Enabled = False
        End If

    End Sub

    Private Sub cbTipoVar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoVar.SelectedIndexChanged
        Dim IngressoScelto As cMainIngresso
        Dim UscitaScelta As cUscita

        cbID.Items.Clear()

        ' Any index other than 0 or 1 leaves the ID list empty.
        Select Case cbTipoVar.SelectedIndex

            Case 0

                For Each IngressoScelto In mListaIngressi.Tipi.Values
                    If mAbilitaGruppi Then
                        ' When group filtering is on, a channel is listed only if AppartieneForza
                        ' accepts its groups for this user.
                        If mUtente.AppartieneForza(IngressoScelto.Gruppi) Then
                            cbID.Items.Add(IngressoScelto.ID)
                        End If
                    Else
                        cbID.Items.Add(IngressoScelto.ID)
                    End If
                Next

            Case 1

                For Each UscitaScelta In mListaUscite.Tipi.Values
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(UscitaScelta.Gruppi) Then
                            cbID.Items.Add(UscitaScelta.ID)
                        End If
                    Else
                        cbID.Items.Add(UscitaScelta.ID)
                    End If
                Next

        End Select

        ' Selecting the first ID raises cbID_SelectedIndexChanged and so calls SelID. After Clear
        ' the index is already -1, so setting -1 raises no event, and SelID is called directly to
        ' disable the checkboxes.
        If cbID.Items.Count > 0 Then
            cbID.SelectedIndex = 0
        Else
            cbID.Text = ""
            cbID.SelectedIndex = -1
            SelID()
        End If

    End Sub

    Private Sub cbID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbID.SelectedIndexChanged
        SelID()
    End Sub

    Private Sub SelID()

        If cbID.SelectedIndex >= 0 Then

            Select Case cbTipoVar.SelectedIndex

                Case 0

                    ' An ID missing from the loaded list disables both checkboxes instead of
                    ' throwing on lookup.
                    If mListaIngressi.Tipi.Contains(cbID.SelectedItem.ToString) Then
                        Dim IngressoScelto As cMainIngresso = mListaIngressi.Tipi.Item(cbID.SelectedItem.ToString)
                        With IngressoScelto
                            AbilitaCheckBox(True)
                            cbAbilitato.Checked = .Abilitato
                            ' The originals are stored before the boxes are ticked, so a later OK
                            ' compares the user's edits against the channel's stored state and not
                            ' against earlier edits.
                            iManut = .InManutenzione
                            iCalibr = .InCalibrazione
                            cbManut.Checked = .InManutenzione
                            cbCalibr.Checked = .InCalibrazione
                        End With
                    Else
                        AbilitaCheckBox(False)
                    End If


                Case 1

                    If mListaUscite.Tipi.Contains(cbID.SelectedItem.ToString) Then
                        Dim UscitaScelta As cUscita = mListaUscite.Tipi.Item(cbID.SelectedItem.ToString)
                        With UscitaScelta
                            AbilitaCheckBox(True)
                            cbAbilitato.Checked = .Abilitato
                            iManut = .InManutenzione
                            iCalibr = .InCalibrazione
                            cbManut.Checked = .InManutenzione
                            cbCalibr.Checked = .InCalibrazione
                        End With
                    Else
                        AbilitaCheckBox(False)
                    End If

            End Select

        Else
            AbilitaCheckBox(False)
        End If

    End Sub

#Region "Routine Multi Lingua"

    ''' <summary>
    ''' Each CercaVoce call passes the current text as its fallback, so a missing key keeps the
    ''' existing or Italian default. The form section and the shared Generali section are applied
    ''' independently.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage

        If Lang.SetSection("fCambiaStato") Then
            mModSt = Lang.CercaVoce("ModSt", mModSt)
            mIDNull = Lang.CercaVoce("IDNull", mIDNull)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            lTipoVar.Text = Lang.CercaVoce("lTipoVar", lTipoVar.Text)
            lID.Text = Lang.CercaVoce("lID", lID.Text)
            cbAbilitato.Text = Lang.CercaVoce("cbAbilitato", cbAbilitato.Text)
            cbManut.Text = Lang.CercaVoce("cbManut", cbManut.Text)
            cbCalibr.Text = Lang.CercaVoce("cbCalibr", cbCalibr.Text)
        End If

        If Lang.SetSection("Generali") Then
            mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", mMsgBoxTitle)
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        End If

    End Sub

#End Region

End Class
