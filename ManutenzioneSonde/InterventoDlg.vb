' Collects one maintenance or calibration intervention into a cManut object through a modal
' dialog. The caller sets ConnectionString, Utente and AbilitaGruppi (and Manut if needed) before
' showing the form, because Load reads the input and output lists from that connection and fills
' the intervention choices from the user's Livello. Choosing a probe kind in cbTipoVar rebuilds
' the ID list from those loaded lists. OK validates the fields, asks for confirmation and copies
' them into mManut, which the caller reads once DialogResult is OK.
Imports VariabiliGlobali

Public Class InterventoDlg
    Implements ClassiBase.ILanguage

    Private mConnectionString As String
    ''' <summary>
    ''' Built from the application culture's short date pattern with a four-digit year cut to two,
    ''' so "dd/MM/yyyy" becomes "dd/MM/yy"; Load appends the time part.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    ''' <summary>
    ''' Filled by Load and read only by the cbTipoVar handler to list input and output IDs.
    ''' </summary>
    Private mListaIngressi As New ConfigurazioneCanali.cListaIngressi
    Private mListaUscite As New ConfigurazioneCanali.cConfUscite
    Private mUtente As New GestioneUtenti.cUtente
    Private mAbilitaGruppi As Boolean
    ''' <summary>
    ''' Only the fields assigned in OK_Button_Click are overwritten, so values set by the caller
    ''' through Manut persist in the rest of the object.
    ''' </summary>
    Private mManut As New cManut
    ''' <summary>
    ''' These message defaults and mMsgBoxTitle are replaced by UpdateLanguage when the language has
    ''' matching entries.
    ''' </summary>
    Private mRegInt As String = "Registrare l'intervento?"
    Private mNoData As String = "La Data/Ora di Inizio deve essere minore della Data/Ora di Fine"
    Private mDataFine As String = "La Data/Ora di Fine non può essere maggiore di quella attuale"
    Private mIDNull As String = "L'ID dell'Ingresso/Uscita non può essere nullo"
    Private mMsgBoxTitle As String = "Ralravik Telecontrollo"

    Public Property ConnectionString() As String
        Get
            Return Me.mConnectionString
        End Get
        Set(ByVal Value As String)
            Me.mConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Load, OK and the intervention-type handler all branch on this user's Livello, so it must be
    ''' set before the form loads.
    ''' </summary>
    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Return Me.mUtente
        End Get
        Set(ByVal Value As GestioneUtenti.cUtente)
            Me.mUtente = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, the ID list only offers inputs and outputs whose Gruppi pass
    ''' Utente.AppartieneForza.
    ''' </summary>
    Public Property AbilitaGruppi() As Boolean
        Get
            Return Me.mAbilitaGruppi
        End Get
        Set(ByVal Value As Boolean)
            Me.mAbilitaGruppi = Value
        End Set
    End Property

    Public Property Manut() As cManut
        Get
            Return Me.mManut
        End Get
        Set(ByVal Value As cManut)
            Me.mManut = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is written to mManut unless validation passes and the user answers Yes, so a No
    ''' leaves the dialog open with mManut unchanged.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim ris As MsgBoxResult

        If ValidaCampi() Then
            ris = MsgBox(Me.mRegInt, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.mMsgBoxTitle)
            If ris = MsgBoxResult.Yes Then
                Me.mManut.TempoInizio = Me.dtpInizio.Value
                Me.mManut.TempoFine = Me.dtpFine.Value
                Me.mManut.ID = Me.cbID.Text
                ' The direct cast requires the cbTipoVar position to equal the TIPO_SONDA value;
                ' Load adds every StringaTipoSonda entry in array order.
                Me.mManut.TipoSonda = CType(Me.cbTipoVar.SelectedIndex, VariabiliGlobali.TIPO_SONDA)
                ' Combo positions mean different things per level because Load gives each level a
                ' different subset. Full-access levels cast the position directly; a manutentore's
                ' positions 0, 1, 2 map to TI_MANUT_PROG, TI_MANUT_STR, TI_RIPAR and a
                ' calibratore's 0, 1 to TI_CALIBR_PROG, TI_CALIBR_STR. Any other level leaves
                ' TipoIntervento as it was.
                Select Case Me.mUtente.Livello
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, _
                        GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                        Me.mManut.TipoIntervento = CType(Me.cbTipoIntervento.SelectedIndex, cManut.TIPO_INTERVENTO)
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE
                        Select Case Me.cbTipoIntervento.SelectedIndex
                            Case 0
                                Me.mManut.TipoIntervento = cManut.TIPO_INTERVENTO.TI_MANUT_PROG
                            Case 1
                                Me.mManut.TipoIntervento = cManut.TIPO_INTERVENTO.TI_MANUT_STR
                            Case 2
                                Me.mManut.TipoIntervento = cManut.TIPO_INTERVENTO.TI_RIPAR
                        End Select
                    Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_CALIBRATORE
                        Select Case Me.cbTipoIntervento.SelectedIndex
                            Case 0
                                Me.mManut.TipoIntervento = cManut.TIPO_INTERVENTO.TI_CALIBR_PROG
                            Case 1
                                Me.mManut.TipoIntervento = cManut.TIPO_INTERVENTO.TI_CALIBR_STR
                        End Select
                End Select
                Me.mManut.Note = Me.tbNote.Text.Trim
                Me.mManut.CalibrazioneAlterata = Me.cbCal.Checked
                ' Maintenance and repair kinds store a calibration validity of 0; calibration
                ' kinds store the numeric field converted with CInt.
                Select Case Me.mManut.TipoIntervento
                    Case cManut.TIPO_INTERVENTO.TI_MANUT_PROG, cManut.TIPO_INTERVENTO.TI_MANUT_STR, cManut.TIPO_INTERVENTO.TI_RIPAR
                        Me.mManut.ValiditaCalibrazione = 0
                    Case cManut.TIPO_INTERVENTO.TI_CALIBR_PROG, cManut.TIPO_INTERVENTO.TI_CALIBR_STR
                        Me.mManut.ValiditaCalibrazione = CInt(Me.nudValCal.Value)
                End Select

                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order and only the first failing one shows its message, so a wrong start/end
    ''' order hides any ID problem.
    ''' </summary>
    Private Function ValidaCampi() As Boolean
        Dim ris As Boolean = True

        If Me.dtpInizio.Value >= Me.dtpFine.Value Then
            MsgBox(Me.mNoData, MsgBoxStyle.Exclamation, Me.mMsgBoxTitle)
            ris = False
        ElseIf Me.dtpFine.Value >= Now.AddMinutes(30) Then
            MsgBox(Me.mDataFine, MsgBoxStyle.Exclamation, Me.mMsgBoxTitle)
            ris = False
        ElseIf Me.cbID.Text = "" Then
            MsgBox(Me.mIDNull, MsgBoxStyle.Exclamation, Me.mMsgBoxTitle)
            ris = False
        End If

        Return ris
    End Function

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The lists must be loaded before cbTipoVar.SelectedIndex is set, since that assignment raises
    ''' the handler that reads them. The same applies to cbTipoIntervento, whose assignment sets the
    ''' enabled state of cbCal and nudValCal. Setting index 0 needs at least one item, so the user's
    ''' level must be one of those handled here.
    ''' </summary>
    Private Sub InterventoDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        Me.dtpInizio.CustomFormat = Me.mDateFormat & " HH:mm:ss"
        Me.dtpFine.CustomFormat = Me.mDateFormat & " HH:mm:ss"
        Me.mListaIngressi.ConnectionString = Me.mConnectionString
        Me.mListaIngressi.CaricaDati()
        Me.mListaUscite.ConnectionString = Me.mConnectionString
        Me.mListaUscite.CaricaDati()
        Me.cbTipoIntervento.Items.Clear()
        Select Case Me.mUtente.Livello
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, _
                GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                ' Full-access levels see every non-empty entry in array order, which OK relies on
                ' when casting the position to TIPO_INTERVENTO.
                For i = 0 To VariabiliGlobali.StringaTipoIntervento.Length - 1
                    If VariabiliGlobali.StringaTipoIntervento(i) <> "" Then _
                        Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(i))
                Next
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE
                ' A manutentore gets entries 0, 2 and 4 and a calibratore entries 1 and 3,
                ' matching the position mapping in OK_Button_Click.
                Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(0))
                Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(2))
                Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(4))
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_CALIBRATORE
                Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(1))
                Me.cbTipoIntervento.Items.Add(VariabiliGlobali.StringaTipoIntervento(3))
        End Select
        Me.cbTipoIntervento.SelectedIndex = 0
        Me.cbTipoVar.Items.Clear()
        For i = 0 To VariabiliGlobali.StringaTipoSonda.Length - 1
            Me.cbTipoVar.Items.Add(VariabiliGlobali.StringaTipoSonda(i))
        Next
        Me.cbTipoVar.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rebuilds the ID choices each time the probe kind changes, using the lists loaded in Load.
    ''' </summary>
    Private Sub cbTipoVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTipoVar.SelectedIndexChanged
        Dim mIngresso As ConfigurazioneCanali.cMainIngresso
        Dim mUscita As ConfigurazioneCanali.cUscita

        Me.cbID.Items.Clear()
        ' Only inputs (TS_INPUT) and outputs (TS_OUTPUT) supply IDs. Any other kind
        ' leaves cbID empty.
        Select Case Me.cbTipoVar.SelectedIndex
            Case TIPO_SONDA.TS_INPUT
                ' With AbilitaGruppi off every loaded ID is listed; with it on, only those whose
                ' groups pass AppartieneForza.
                For Each mIngresso In Me.mListaIngressi.Tipi.Values
                    If Me.mAbilitaGruppi Then
                        If Me.mUtente.AppartieneForza(mIngresso.Gruppi) Then _
                            Me.cbID.Items.Add(mIngresso.ID)
                    Else
                        Me.cbID.Items.Add(mIngresso.ID)
                    End If
                Next
            Case TIPO_SONDA.TS_OUTPUT
                For Each mUscita In Me.mListaUscite.Tipi.Values
                    If Me.mAbilitaGruppi Then
                        If Me.mUtente.AppartieneForza(mUscita.Gruppi) Then _
                            Me.cbID.Items.Add(mUscita.ID)
                    Else
                        Me.cbID.Items.Add(mUscita.ID)
                    End If
                Next
        End Select

        ' With no IDs the text is cleared and nothing is selected, so ValidaCampi stops the save
        ' with the mIDNull message.
        If Me.cbID.Items.Count > 0 Then
            Me.cbID.SelectedIndex = 0
        Else
            Me.cbID.Text = ""
            Me.cbID.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Each CercaVoce call passes the current text as its fallback argument. The dialog's own
    ''' section is read first, then Generali supplies the message box title and the Cancel caption.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("InterventoDlg") Then
            Me.mRegInt = Lang.CercaVoce("RegInt", Me.mRegInt)
            Me.mIDNull = Lang.CercaVoce("IDNull", Me.mIDNull)
            Me.mNoData = Lang.CercaVoce("NoData", Me.mNoData)
            Me.mDataFine = Lang.CercaVoce("DataFine", Me.mDataFine)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Me.lInizio.Text = Lang.CercaVoce("lInizio", Me.lInizio.Text)
            Me.lFine.Text = Lang.CercaVoce("lFine", Me.lFine.Text)
            Me.lInter.Text = Lang.CercaVoce("lInter", Me.lInter.Text)
            Me.lTipoVar.Text = Lang.CercaVoce("lTipoVar", Me.lTipoVar.Text)
            Me.lID.Text = Lang.CercaVoce("lID", Me.lID.Text)
            Me.lNote.Text = Lang.CercaVoce("lNote", Me.lNote.Text)
            Me.cbCal.Text = Lang.CercaVoce("cbCal", Me.cbCal.Text)
            Me.lValiditaCal.Text = Lang.CercaVoce("lValiditaCal", Me.lValiditaCal.Text)
            Me.lGiorni.Text = Lang.CercaVoce("lGiorni", Me.lGiorni.Text)
        End If
        If Lang.SetSection("Generali") Then
            Me.mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", Me.mMsgBoxTitle)
            Me.Cancel_Button.Text = Lang.CercaVoce("bCancel", Me.Cancel_Button.Text)
        End If
    End Sub

    ''' <summary>
    ''' Calibration kinds enable the validity field and clear and disable cbCal, so
    ''' CalibrazioneAlterata is saved as False. Maintenance and repair kinds do the reverse. For
    ''' full-access levels positions 1 and 3 are calibration, matching Load's order. A manutentore
    ''' only has maintenance kinds and a calibratore only calibration kinds, so their state does not
    ''' depend on the position.
    ''' </summary>
    Private Sub cbTipoIntervento_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoIntervento.SelectedIndexChanged
        Select Case Me.mUtente.Livello
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE_CALIBRATORE, GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_SUPERVISORE, _
                GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                Select Case Me.cbTipoIntervento.SelectedIndex
                    Case 0, 2, 4
                        Me.cbCal.Enabled = True
                        Me.nudValCal.Enabled = False
                    Case 1, 3
                        Me.cbCal.Enabled = False
                        Me.cbCal.Checked = False
                        Me.nudValCal.Enabled = True
                End Select
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_MANUTENTORE
                Me.cbCal.Enabled = True
                Me.nudValCal.Enabled = False
            Case GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_CALIBRATORE
                Me.cbCal.Enabled = False
                Me.cbCal.Checked = False
                Me.nudValCal.Enabled = True
        End Select
    End Sub
End Class
