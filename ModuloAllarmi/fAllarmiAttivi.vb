' A Windows Forms window that lists active alarms in a grid, colours each row by its state and
' lets the user accept the selected alarms. On load it reads the input list and the active-alarm
' list from the database named by ConnectionString, draws the grid and starts the timer. Each tick
' asks the alarm manager whether the active list changed; if so, it reloads the list and redraws
' on the form's thread. Redraws, acceptance and the double-click lookup run inside one mutex.
' GestioneAllarmi must be set before the form loads, because the timer and acceptance call it
' without a null check.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports ConfigurazioneCanali.VariabiliGlobali
Imports StruttureDati
Imports GestioneUtenti
Imports System.Threading

Public Class fAllarmiAttivi
    Implements ILanguage

    ''' <summary>
    ''' Used to wrap Aggiorna so the timer handler can run it through Me.Invoke.
    ''' </summary>
    Public Delegate Sub AggiornaDelegate()
    ''' <summary>
    ''' Raised on each click of the accept button, before any acceptance work starts.
    ''' </summary>
    Public Event UserActive()
    Private mGestioneAll As cGestioneAllarmi
    Private mConnStr As String
    Private mListaAttivi As New cListaAllarmiAttivi
    ''' <summary>
    ''' Taken around grid redraws, acceptance and the double-click lookup. A Mutex is owned per
    ''' thread and is re-entrant for its owner, so it only blocks callers on a different thread.
    ''' </summary>
    Private MyMutex As New Mutex
    Private mListaIngressi As New cListaIngressi
    ''' <summary>
    ''' Set this before the form loads: the setter passes the string to both lists, whose CaricaDati
    ''' calls run in Load.
    ''' </summary>
    Property ConnectionString() As String
        Get
            ConnectionString = mConnStr
        End Get
        Set(ByVal value As String)
            mConnStr = value
            mListaAttivi.ConnectionString = mConnStr
            mListaIngressi.ConnectionString = mConnStr
        End Set
    End Property
    Property GestioneAllarmi() As cGestioneAllarmi
        Get
            GestioneAllarmi = mGestioneAll
        End Get
        Set(ByVal value As cGestioneAllarmi)
            mGestioneAll = value
        End Set
    End Property
    Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub
    ''' <summary>
    ''' Supplies the permission check for acceptance and the group membership test used to filter
    ''' the grid.
    ''' </summary>
    Private mUtente As New cUtente
    Property Utente() As cUtente
        Set(ByVal value As cUtente)
            mUtente = value
        End Set
        Get
            Utente = mUtente
        End Get
    End Property

    ''' <summary>
    ''' When True, the grid drops alarms whose input is known but does not belong to the user's
    ''' groups. Alarms whose input is missing from the input list are still shown.
    ''' </summary>
    Private mAbilitaGruppi As Boolean
    Property AbilitaGruppi() As Boolean
        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
        Get
            AbilitaGruppi = mAbilitaGruppi
        End Get
    End Property

    Private Sub bEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsci.Click
        Me.Close()
    End Sub


    Private Sub bAccetta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAccetta.Click
        RaiseEvent UserActive()
        Accetta()
    End Sub

    ''' <summary>
    ''' Works through every selected row and looks up its alarm by the ID in column 0. Alarms that
    ''' are already accepted are skipped. For the rest, the manager decides the note rule. TN_NOACC
    ''' shows the level message and accepts nothing, TN_NONOTA accepts with an empty note, and
    ''' TN_NOTA opens the note dialog and accepts only on OK. An exception ends the loop, so the
    ''' remaining selected rows are left untouched.
    ''' </summary>
    Private Sub Accetta()
        Dim myAll As cAllarme
        Dim mytime As DateTime
        ' Nothing gives DateTime.MinValue, which serves as the marker for "not yet accepted".
        mytime = Nothing
        Dim msg As String = ""
        MyMutex.WaitOne()
        Try

            For Each MySel As DataGridViewRow In dgwAttivi.SelectedRows
                myAll = mListaAttivi.Tipi(CInt(MySel.Cells(0).Value))
                If myAll.TempoAccettazione = mytime Then
                    Dim note As String = ""
                    Dim Ok As Boolean = False
                    Dim res As TIPO_NOTA
                    ' The manager compares the input, the alarm type text and the user to choose
                    ' which acceptance rule applies.
                    res = mGestioneAll.ControllaNotaAcc(myAll.Ingresso, StringaTipoAllarme(myAll.TipoAllarme), mUtente)
                    Select Case res
                        Case TIPO_NOTA.TN_NOACC

                            MsgBox(mNoLevel, MsgBoxStyle.Critical, mMsgBoxCap)
                        Case TIPO_NOTA.TN_NONOTA
                            note = ""
                            Ok = True
                        Case TIPO_NOTA.TN_NOTA
                            Dim DlgNote As New NoteDlg
                            If Not (mLang Is Nothing) Then DlgNote.UpdateLanguage(mLang)
                            DlgNote.lAllarme.Text = mAlarm & myAll.ID & " - " & myAll.Ingresso & " - " & StringaTipoAllarme(myAll.TipoAllarme)
                            If DlgNote.ShowDialog() = DialogResult.OK Then
                                Ok = True
                                note = DlgNote.tNote.Text

                            End If

                    End Select
                    If Ok Then
                        ' The acceptance time is the local clock at the moment of the click.
                        If Not mGestioneAll.AccettaAllarme(myAll.Ingresso, Now, StringaTipoAllarme(myAll.TipoAllarme), myAll.ID, mUtente, note) Then
                            msg = mGestioneAll.ExMessage
                            ' A refusal for insufficient level is shown as critical; any other
                            ' failure is shown as a warning prefixed with the acceptance-error
                            ' text.
                            If msg = mNoLevel Then
                                MsgBox(mGestioneAll.ExMessage, MsgBoxStyle.Critical, mMsgBoxCap)
                            Else
                                MsgBox(mErrTac + mGestioneAll.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(mErrTac + ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Finally
            MyMutex.ReleaseMutex()
        End Try
    End Sub


    ''' <summary>
    ''' Stops the timer and drops the manager reference. A tick that still fires afterwards fails
    ''' inside its own Try and is ignored.
    ''' </summary>
    Private Sub fAllarmiAttivi_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
        mGestioneAll = Nothing
    End Sub

    Private mLang As cLanguage
    ''' <summary>
    ''' A load error is reported, but the grid is still drawn from whatever the lists hold.
    ''' </summary>
    Private Sub fAllarmiAttivi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not mListaIngressi.CaricaDati Then
            MsgBox(mErrCarIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        If Not mListaAttivi.CaricaDati Then
            MsgBox(mErrCar & mListaAttivi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        RefreshGrid()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. Before clearing, it saves the IDs of the selected rows and
    ''' the first visible row; afterwards it reselects rows whose IDs still exist and restores the
    ''' scroll position. Example: with IDs "5" and "9" selected, if 9 is added as the third row then
    ''' myRow becomes {-1, 2}. Only row 2 is reselected, because alarm 5 is gone.
    ''' </summary>
    Private Sub RefreshGrid()

        Dim rownum As Integer = 1
        ' One-element defaults; they are only read when at least one row was selected.
        Dim myId() As String = {""}
        Dim myRow() As Integer = {0}
        ' Reset so that AggiungiElementoGrid's row counter starts again at the first row after
        ' Rows.Clear.
        ActRow = 0
        Dim FirstDisplayedRow As Integer = dgwAttivi.FirstDisplayedScrollingRowIndex
        Dim SelRows As Integer = dgwAttivi.SelectedRows.Count


        If SelRows > 0 Then
            ReDim myId(SelRows - 1)
            ReDim myRow(SelRows - 1)
            For i As Integer = 0 To SelRows - 1
                myId(i) = dgwAttivi.SelectedRows(i).Cells(0).Value.ToString
                myRow(i) = -1
            Next
        End If
        dgwAttivi.Rows.Clear()

        If mAbilitaGruppi Then
            For Each MyAll As cAllarme In mListaAttivi.Tipi.Values
                Dim thisAll As cAllarme = MyAll
                If mListaIngressi.Tipi.Contains(thisAll.Ingresso) Then
                    Dim myIng As cMainIngresso
                    myIng = mListaIngressi.Tipi(thisAll.Ingresso)
                    If mUtente.AppartieneForza(myIng.Gruppi) Then
                        AggiungiElementoGrid(MyAll)
                        If SelRows > 0 Then
                            For i As Integer = 0 To SelRows - 1
                                If thisAll.ID.ToString = myId(i) Then
                                    ' rownum counts from 1, so the grid index of the row just
                                    ' added is rownum - 1.
                                    myRow(i) = rownum - 1
                                End If
                            Next
                        End If
                        rownum += 1
                    End If
                Else
                    AggiungiElementoGrid(MyAll)
                    If SelRows > 0 Then
                        For i As Integer = 0 To SelRows - 1
                            If thisAll.ID.ToString = myId(i) Then
                                myRow(i) = rownum - 1
                            End If
                        Next
                    End If
                    rownum += 1
                End If
                thisAll = Nothing
            Next
        Else
            For Each MyAll As cAllarme In mListaAttivi.Tipi.Values
                Dim thisAll As cAllarme = MyAll
                AggiungiElementoGrid(MyAll)
                If SelRows > 0 Then
                    For i As Integer = 0 To SelRows - 1
                        If thisAll.ID.ToString = myId(i) Then
                            myRow(i) = rownum - 1
                        End If
                    Next
                End If
                rownum += 1
                thisAll = Nothing
            Next
        End If


        ' Clears the default selection the grid applies while rows are being added, so only the
        ' saved rows end up selected.
        dgwAttivi.ClearSelection()
        If SelRows > 0 Then
            For i As Integer = 0 To SelRows - 1
                If myRow(i) > -1 Then
                    dgwAttivi.Rows(myRow(i)).Selected = True
                End If
            Next
        End If

        ' The scroll position is restored only if that row still exists; for example, if the first
        ' visible row was 30 and only 20 rows are left, the default position is kept.
        If FirstDisplayedRow >= 0 AndAlso dgwAttivi.Rows.Count > FirstDisplayedRow Then
            dgwAttivi.FirstDisplayedScrollingRowIndex = FirstDisplayedRow
        End If


    End Sub

    Dim ActRow As Integer
    ''' <summary>
    ''' Adds one row with the columns ID, start, input, type, acceptance, end, user and note. It
    ''' then colours the row red when the alarm is neither accepted nor ended, lime green when it
    ''' has ended but is not accepted, and yellow once it is accepted. ActRow must equal the index
    ''' of the row just added, which holds only while rows are added solely here and after ActRow
    ''' was reset.
    ''' </summary>
    Private Sub AggiungiElementoGrid(ByVal MyAll As cAllarme)
        Dim dtAccettazione As String
        Dim dtFine As String
        Dim acolor As Color
        Dim mytime As DateTime
        mytime = Nothing
        Dim thisAll As cAllarme = MyAll
        ' A MinValue time is shown as an empty cell, and the colour choice below relies on that
        ' empty text.
        If thisAll.TempoAccettazione = mytime Then
            dtAccettazione = ""
        Else
            dtAccettazione = thisAll.TempoAccettazione.ToString(mDateFormat & " HH:mm:ss")
        End If
        If thisAll.TempoFine = mytime Then
            dtFine = ""
        Else
            dtFine = thisAll.TempoFine.ToString(mDateFormat & " HH:mm:ss")
        End If
        Dim tipo As String = StringaTipoAllarme(thisAll.TipoAllarme)
        dgwAttivi.Rows.Add(thisAll.ID, thisAll.TempoInizio.ToString(mDateFormat & " HH:mm:ss"), thisAll.Ingresso, tipo, dtAccettazione, dtFine, thisAll.Utente, thisAll.Note)

        If dtAccettazione = "" Then
            If dtFine = "" Then
                acolor = Color.Red
            Else
                acolor = Color.LimeGreen
            End If
        Else
            acolor = Color.Yellow
        End If
        For i As Integer = 0 To dgwAttivi.ColumnCount - 1
            dgwAttivi.Rows(ActRow).Cells(i).Style.BackColor = acolor
        Next
        If mListaIngressi.Tipi.Contains(thisAll.Ingresso) Then
            Dim myIng As cMainIngresso
            myIng = mListaIngressi.Tipi(thisAll.Ingresso)
            ' Shows the input's description as a tooltip on the input column.
            dgwAttivi.Rows(ActRow).Cells(2).ToolTipText = myIng.Descrizione

        End If
        ActRow += 1
        thisAll = Nothing
    End Sub
    ''' <summary>
    ''' Returns the ID text of the first selected row, or an empty string when nothing is selected.
    ''' </summary>
    Private Function IdRiga() As String
        If dgwAttivi.SelectedRows.Count > 0 Then
            IdRiga = dgwAttivi.SelectedRows(0).Cells(0).Value.ToString
        Else
            IdRiga = ""
        End If
    End Function
    ''' <summary>
    ''' Reloads only the active alarms, not the inputs, and does so outside the mutex; only the
    ''' redraw is protected. Errors during the redraw are ignored.
    ''' </summary>
    Private Sub Aggiorna()
        If Not mListaAttivi.CaricaDati Then
            MsgBox(mErrCar & mListaAttivi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        MyMutex.WaitOne()
        Try

            RefreshGrid()

        Catch ex As Exception

        Finally
            MyMutex.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' The timer is switched off while a tick runs so ticks cannot pile up during the reload, and
    ''' it is switched back on in Finally even when the check or the redraw throws.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Try
            If mGestioneAll.CambiataListaAttivi Then
                Dim Agg As New AggiornaDelegate(AddressOf Aggiorna)
                Me.Invoke(Agg)
            End If

        Catch ex As Exception

        Finally
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a communication-error alarm opens a small window showing its code and error
    ''' description. Double-clicking a header gives RowIndex -1; the lookup then throws and the
    ''' inner Try swallows the error.
    ''' </summary>
    Private Sub dgwAttivi_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgwAttivi.CellMouseDoubleClick
        If dgwAttivi.SelectedRows.Count = 0 Then Exit Sub
        MyMutex.WaitOne()
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim myAll As cAllarme
                Dim Rig As Integer
                Rig = e.RowIndex
                Try
                    Dim myId As Integer = dgwAttivi.Rows(Rig).Cells(0).Value
                    myAll = mListaAttivi.Tipi(myId)
                    ' Only Errore_Com alarms carry a code and error description, so only they open
                    ' the info window, non-modally.
                    If myAll.TipoAllarme = cIngresso.TIPO_ALLARME.Errore_Com Then
                        Dim myfInfo As New fInfo
                        myfInfo.Text = mInfoAll
                        myfInfo.bChiudi.Text = mChiudi
                        myfInfo.Label1.Text = mCodice & myAll.Codice & mDescr & myAll.ErrDescr
                        myfInfo.Show()
                    End If

                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        Finally
            MyMutex.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the selection whenever the form loses focus, so accepting requires a fresh selection.
    ''' </summary>
    Private Sub fAllarmiAttivi_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        dgwAttivi.ClearSelection()
    End Sub

    Private Sub bAnnullaSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnullaSel.Click
        dgwAttivi.ClearSelection()
    End Sub

    Private Sub dgwAttivi_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgwAttivi.CellContentClick

    End Sub

    ''' <summary>
    ''' Keeps the language for the note dialog and reads each text from the "fAllarmiAttivi"
    ''' section, falling back to the current value. The message box caption comes from the
    ''' "Generali" section.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        mLang = Lang
        If Lang.SetSection("fAllarmiAttivi") Then
            mAlarm = Lang.CercaVoce("Allarme", mAlarm)
            mNoLevel = Lang.CercaVoce("NoLevel", mNoLevel)
            mErrTac = Lang.CercaVoce("ErrTac", mErrTac)
            mErrCarIngr = Lang.CercaVoce("ErrCarIngr", mErrCarIngr)
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mCodice = Lang.CercaVoce("Codice", mCodice)
            mDescr = Lang.CercaVoce("Descr", mDescr)
            mInfoAll = Lang.CercaVoce("InfoAll", mInfoAll)
            mChiudi = Lang.CercaVoce("Chiudi", mChiudi)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            bAccetta.Text = Lang.CercaVoce("bAccetta", bAccetta.Text)
            bAnnullaSel.Text = Lang.CercaVoce("bAnnullaSel", bAnnullaSel.Text)
            For i As Integer = 0 To 7
                ' In VB, + binds tighter than &, so for i = 0 the key is "dgwAttiviCol1". Columns
                ' 0 to 7 therefore map to keys 1 to 8.
                dgwAttivi.Columns(i).HeaderText = Lang.CercaVoce("dgwAttiviCol" & i + 1, dgwAttivi.Columns(i).HeaderText)

            Next
        End If
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
    End Sub

#Region "Lingue"

    ''' <summary>
    ''' Shortens a four-digit year in the culture's short date pattern, for example "dd/MM/yyyy" to
    ''' "dd/MM/yy". The grid then appends " HH:mm:ss" to it.
    ''' </summary>
    Dim mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Dim mAlarm As String = "Allarme "
    Dim mNoLevel As String = "Livello insufficiente per accettare questo allarme"
    Dim mErrTac As String = "Errore nella accettazione: "
    Dim mMsgBoxCap As String = "Attenzione"
    Dim mErrCarIngr As String = "Errore nel caricamento degli ingressi: "
    Dim mErrCar As String = "Errore nel caricamento degli allarmi attivi: "
    Dim mCodice As String = "Codice: "
    Dim mDescr As String = ", Descrizione: "
    Dim mInfoAll As String = "Informazioni Allarme"
    Dim mChiudi As String = "Chiudi"

#End Region

End Class
