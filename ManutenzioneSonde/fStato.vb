' Shows a date-filtered history of input and output state changes in a grid, and lets the user add
' new states, print the list or export it. The load handler fills the input and output lists and
' hands them, with the user and connection string, to the state list; every search then calls
' CaricaDati. CaricaDati copies the filter fields into that list, reloads it and redraws the grid
' through RefreshGrid. Printing and export rebuild a report data collection from the visible grid
' rows, so they show exactly what the user sees after group filtering. UpdateLanguage replaces the
' Italian default texts and keeps the language object for the state-change dialog.
Imports GestioneUtenti
Imports ConfigurazioneCanali

Public Class fStato
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Holds the filter (probe type, ID, time range) and the loaded state records; the grid, report
    ''' comments and inserts all go through this one instance.
    ''' </summary>
    Dim mListaStato As New cListaStato

    Private mConnectionString As String
    ''' <summary>
    ''' The default search covers the last year up to the moment the form was created.
    ''' </summary>
    Private mInizio As Date = Now.AddYears(-1)
    Private mFine As Date = Now
    Private ActRow As Integer
    ''' <summary>
    ''' Short date pattern with a two-digit year, e.g. "dd/MM/yyyy" becomes "dd/MM/yy"; with "
    ''' HH:mm:ss" appended it formats every time shown or parsed on the form.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mLang As ClassiBase.cLanguage

    Private mExportDir As String = ""
    Private mTipiStampa As Collection

    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite

    Private mUtente As New cUtente
    Private mAbilitaGruppi As Boolean

    'Lingua
    Private mTutti As String = "TUTTI"
    Private mInizioStr As String = "Il campo Inizio Ricerca deve essere una data valida."
    Private mFineStr As String = "Il campo Fine Ricerca deve essere una data valida."
    Private mMsgBoxCap As String = "Attenzione"
    Private mErrCar As String = "Errore nel caricamento delle modifiche allo stato degli Ingressi/Uscite: "
    Private mErrCarIngr As String = "Errore nel caricamento della lista degli ingressi. "
    Private mErrCarUsc As String = "Errore nel caricamento della lista delle uscite. "
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mFileStr As String = "StatoInOut"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mErrSt As String = "Errore nella stampa: "
    Private mTipoStr As String = ", tipo sonda: "
    Private mIDStr As String = ", ID: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Stato Ingressi/Uscite"
    Private mUtenteStr As String = "UTENTE: "

    Public Event UserActive()
    Public Event Export(ByVal ExpDir As String)

    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            mConnectionString = Value
        End Set
    End Property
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
    Public Property ExportDir() As String
        Get
            Return mExportDir
        End Get
        Set(ByVal Value As String)
            mExportDir = Value
        End Set
    End Property

    ''' <summary>
    ''' If a date box does not hold a valid date, the user is told but the previous mInizio or mFine
    ''' is kept, so the search still runs with the last valid range.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        Dim OK As Boolean = True
        If IsDate(tbDa.Text.Trim) Then
            mInizio = CDate(tbDa.Text.Trim)
        Else
            MsgBox(mInizioStr, MsgBoxStyle.Information, Me.Text)
        End If
        If IsDate(tbA.Text.Trim) Then
            mFine = CDate(tbA.Text.Trim)
        Else
            MsgBox(mFineStr, MsgBoxStyle.Information, Me.Text)
        End If
        ' Item 0 of cbTipoSonda is the "all" entry, so the type is the index minus one: "all"
        ' gives -1, the first StringaTipoSonda entry gives 0.
        If cbTipoSonda.SelectedIndex >= 0 Then mListaStato.TipoSonda = cbTipoSonda.SelectedIndex - 1
        ' The ID filter is the combo text, so choosing the "all" entry passes that text as the ID.
        If cbID.SelectedIndex >= 0 Then mListaStato.Ingresso = cbID.Text.Trim
        mListaStato.Inizio = mInizio
        mListaStato.Fine = mFine
        ' On failure the grid keeps its previous rows and the error text from the list is shown;
        ' on success the grid is rebuilt.
        OK = mListaStato.CaricaDati
        If Not OK Then
            MsgBox(mErrCar & mListaStato.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Else
            Me.RefreshGrid()
        End If
        Return OK
    End Function
    ''' <summary>
    ''' Column order (time, probe type, ID, field, value, user) is relied on by PopolaCollection,
    ''' which reads cells 0 to 5 back by position.
    ''' </summary>
    Private Sub ScriviElementoGriglia(ByVal iSt As cStato)
        With iSt
            dgwStato.Rows.Add(.Tempo.ToString(mDateFormat & " HH:mm:ss"), _
                              StringaTipoSonda(.TipoSonda), _
                              .ID, _
                              StringaTipoCampo(.Campo), _
                              .Valore, _
                              .Utente)
        End With
    End Sub
    ''' <summary>
    ''' With group checks on, a record is hidden only when its ID is found in the input or output
    ''' list and the user does not belong to that item's groups. Unknown IDs are always shown, and
    ''' every type other than input is looked up among the outputs.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim Rw As Integer = 1
        Dim ActRow As Integer = -1
        dgwStato.Rows.Clear()
        Dim Rec As cStato
        Dim mIng As cMainIngresso
        Dim mUsc As cUscita
        For Each Rec In mListaStato.Tipi.Values
            With Rec
                If mAbilitaGruppi Then
                    If .TipoSonda = TIPO_SONDA.TS_INPUT Then
                        If mListaIngressi.Tipi.Contains(.ID) Then
                            mIng = mListaIngressi.Tipi(.ID)
                            If mUtente.AppartieneForza(mIng.Gruppi) Then
                                Call ScriviElementoGriglia(Rec)
                            End If
                        Else
                            Call ScriviElementoGriglia(Rec)
                        End If
                    Else
                        If mListaUscite.Tipi.Contains(.ID) Then
                            mUsc = mListaUscite.Tipi(.ID)
                            If mUtente.AppartieneForza(mUsc.Gruppi) Then
                                Call ScriviElementoGriglia(Rec)
                            End If
                        Else
                            Call ScriviElementoGriglia(Rec)
                        End If
                    End If
                Else
                    Call ScriviElementoGriglia(Rec)
                End If
            End With
        Next
        ' Clears the selection the grid makes after being refilled, so IdRiga returns an empty
        ' string until the user picks a row.
        dgwStato.ClearSelection()
    End Sub
    ''' <summary>
    ''' Returns the first cell of the selected row, which is the formatted time, or an empty string
    ''' when nothing is selected.
    ''' </summary>
    Private Function IdRiga() As String
        If dgwStato.SelectedRows.Count > 0 Then
            Return dgwStato.SelectedRows(0).Cells(0).Value.ToString
        Else
            Return ""
        End If
    End Function

    Public Sub New(ByVal iConnectionString As String)
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        mConnectionString = iConnectionString
    End Sub

    Private Sub bCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCerca.Click
        ' UserActive is raised before each user action so the host can track activity.
        RaiseEvent UserActive()
        CaricaDati()
    End Sub

    Private Sub fStato_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting SelectedIndex to 0 below fires the type handler before the lists are loaded;
        ' index 0 adds only the "all" ID, so the empty lists are not read yet.
        cbTipoSonda.Items.Clear()
        cbTipoSonda.Items.Add(mTutti)
        Dim i As Integer
        For i = 0 To StringaTipoSonda.Length - 1
            cbTipoSonda.Items.Add(StringaTipoSonda(i))
        Next
        cbTipoSonda.SelectedIndex = 0
        tbDa.Text = mInizio.ToString(mDateFormat & " HH:mm:ss")
        tbA.Text = mFine.ToString(mDateFormat & " HH:mm:ss")
        mListaIngressi.ConnectionString = mConnectionString
        ' On a load failure the handler exits before the lists are linked to mListaStato and
        ' before the first search, leaving the grid empty.
        If Not mListaIngressi.CaricaDati Then
            MsgBox(mErrCarIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If
        mListaUscite.ConnectionString = mConnectionString
        If Not mListaUscite.CaricaDati() Then
            MsgBox(mErrCarUsc & mListaUscite.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If
        mListaStato.ListaIngressi = mListaIngressi
        mListaStato.ListaUscite = mListaUscite
        mListaStato.Utente = mUtente
        mListaStato.ConnectionString = mConnectionString
        ' Only users above operator level may add state changes.
        If mUtente.Livello > cUtente.LIVELLO_UTENTE.LU_OPERATORE Then
            bCambiaStato.Enabled = True
        Else
            bCambiaStato.Enabled = False
        End If
        ' Selects the first export format so bEsporta always has a format text.
        cbEsporta.SelectedIndex = 0
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Rebuilds the ID choices for the chosen type: index 1 lists input IDs, index 2 output IDs,
    ''' and index 0 leaves only the "all" entry. With group checks on, only items whose groups
    ''' include the user are listed.
    ''' </summary>
    Private Sub cbTipoSonda_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoSonda.SelectedIndexChanged
        cbID.Items.Clear()
        cbID.Items.Add(mTutti)
        Select Case cbTipoSonda.SelectedIndex
            Case 0
            Case 1
                Dim mIng As cMainIngresso
                For Each mIng In mListaIngressi.Tipi.Values
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(mIng.Gruppi) Then
                            cbID.Items.Add(mIng.ID)
                        End If
                    Else
                        cbID.Items.Add(mIng.ID)
                    End If
                Next
            Case 2
                Dim mUsc As cUscita
                For Each mUsc In mListaUscite.Tipi.Values
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(mUsc.Gruppi) Then
                            cbID.Items.Add(mUsc.ID)
                        End If
                    Else
                        cbID.Items.Add(mUsc.ID)
                    End If
                Next
        End Select
        If cbID.Items.Count > 0 Then
            cbID.SelectedIndex = 0
        Else
            cbID.Text = ""
            cbID.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Opens the state-change dialog with this form's connection, user, group setting and language.
    ''' On OK, the maintenance and calibration states are inserted separately, so a failure of one
    ''' is reported and the other is still tried.
    ''' </summary>
    Private Sub bCambiaStato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCambiaStato.Click
        Dim OK As Boolean
        RaiseEvent UserActive()
        Dim F As New fCambiaStato
        F.ConnectionString = mConnectionString
        F.Utente = mUtente
        F.AbilitaGruppi = mAbilitaGruppi
        If Not mLang Is Nothing Then F.UpdateLanguage(mLang)
        If F.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Not F.StatoManut Is Nothing Then
                OK = mListaStato.InsertStato(F.StatoManut, mUtente)
                If Not OK Then
                    MsgBox(mListaStato.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                End If
            End If
            If Not F.StatoCal Is Nothing Then
                OK = mListaStato.InsertStato(F.StatoCal, mUtente)
                If Not OK Then
                    MsgBox(mListaStato.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
                End If
            End If
            ' Moves the range end to now so the rows just inserted fall inside the search before
            ' it is reloaded.
            mFine = Now
            tbA.Text = mFine.ToString(mDateFormat & " HH:mm:ss")
            CaricaDati()
        End If
    End Sub

    Private Sub bEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsporta.Click
        RaiseEvent UserActive()
        Dim rEsp As New ClassiBase.cEsporta
        Dim cr As New crStato
        PopolaCollection(cr)
        ' Any other combo text leaves the exporter's format as it was created.
        Select Case cbEsporta.Text
            Case "Excel"
                rEsp.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.EXCEL
            Case "Word"
                rEsp.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.WORD
            Case "PDF"
                rEsp.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.PDF
            Case "RTF"
                rEsp.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.RTF
        End Select
        rEsp.MyReportDocument = cr
        rEsp.FileName = mFileStr
        ' On success the host gets the directory actually used through the Export event; the
        ' report data is cleared and the report released whatever the outcome.
        If rEsp.EsportaWindows(mExportDir) Then
            RaiseEvent Export(rEsp.ExportDirectory)
        Else
            MsgBox(mErrExp & rEsp.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        mTipiStampa.Clear()
        cr.Close()
        cr.Dispose()
    End Sub
    ''' <summary>
    ''' Builds the report data from the grid rows, not from mListaStato, so group filtering is
    ''' respected. Items get keys "K1", "K2" and so on in row order.
    ''' </summary>
    Private Sub PopolaCollection(ByVal IcrSt As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        'Creare la Collection per il report
        mTipiStampa = New Collection
        Dim Campo As String
        Dim k As Integer = 1
        Dim i As Integer
        Dim St As cStatoStampa
        If dgwStato.RowCount > 0 Then
            For i = 0 To dgwStato.RowCount - 1
                St = New cStatoStampa
                With St
                    .Tempo = dgwStato.Rows(i).Cells(0).Value.ToString
                    .TipoSonda = dgwStato.Rows(i).Cells(1).Value.ToString
                    .ID = dgwStato.Rows(i).Cells(2).Value.ToString
                    .Campo = dgwStato.Rows(i).Cells(3).Value.ToString
                    ' The value cell holds the raw state value, which is converted to Boolean and
                    ' shown through SiNo.
                    .Valore = SiNo(CBool(dgwStato.Rows(i).Cells(4).Value))
                    .Utente = dgwStato.Rows(i).Cells(5).Value.ToString
                End With
                mTipiStampa.Add(St, "K" & k)
                k += 1
            Next
        End If
        ' Valorizzare I Titoli
        Dim z As Integer
        For z = 0 To 5
            ' Formula fields Campo1 to Campo6 get the six column headers as quoted report strings;
            ' a single quote is doubled so a header such as "Stato 'A'" stays one valid string.
            IcrSt.DataDefinition.FormulaFields("Campo" & z + 1).Text = "'" & dgwStato.Columns(z).HeaderText.Replace("'", "''") & "'"
        Next

        ' The probe type text comes from the filter last used to load data, not from the current
        ' combo, so the comments match the rows shown: -1 prints the "all" text.
        Campo = mTutti
        If mListaStato.TipoSonda > -1 Then
            Campo = StringaTipoSonda(mListaStato.TipoSonda)
        End If
        ' E.g. "Dal 01/01/23 00:00:00 al 31/01/23 23:59:59, tipo sonda: X, ID: Y" with the default
        ' Italian texts.
        IcrSt.SummaryInfo.ReportComments = mDal & mListaStato.Inizio.ToString(mDateFormat & " HH:mm:ss") & mAl & mListaStato.Fine.ToString(mDateFormat & " HH:mm:ss") & mTipoStr & Campo & mIDStr & mListaStato.Ingresso
        IcrSt.SummaryInfo.ReportAuthor = mUtenteStr & mUtente.Nome
        IcrSt.SummaryInfo.ReportTitle = mRepTitle
        IcrSt.SetDataSource(mTipiStampa)
    End Sub
    Private Sub bStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStampa.Click
        Dim cr As New crStato
        Dim repFileName As String
        Dim Sezione As String = ""
        Dim orig As Integer = 0
        Dim Campo As String = ""
        repFileName = "crStato.rpt"
        RaiseEvent UserActive()

        ' The report is filled before the printer dialog, and the Finally block closes it,
        ' disposes it and clears the data whether the user prints, cancels or an error occurs.
        Try
            PopolaCollection(cr)   'Popolo La Collection
            If pdSt.ShowDialog = DialogResult.OK Then
                cr.PrintOptions.PrinterName = pdSt.PrinterSettings.PrinterName
                ' Copies, collation and page range come straight from the user's printer dialog
                ' choices.
                cr.PrintToPrinter(pdSt.PrinterSettings.Copies, pdSt.PrinterSettings.Collate, pdSt.PrinterSettings.FromPage, pdSt.PrinterSettings.ToPage)
            End If
        Catch ex As System.Exception
            MsgBox(mErrSt & ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Finally
            cr.Close()
            cr.Dispose()
            mTipiStampa.Clear()
        End Try
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Kept so bCambiaStato_Click can translate the dialog it opens.
        mLang = Lang
        mListaStato.UpdateLanguage(Lang)
        ' Each CercaVoce call passes the current text as the fallback, so entries missing from the
        ' "fStato" section keep their present wording.
        If Lang.SetSection("fStato") Then
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mInizioStr = Lang.CercaVoce("InizioStr", mInizioStr)
            mFineStr = Lang.CercaVoce("FineStr", mFineStr)
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrCarIngr = Lang.CercaVoce("ErrCarIngr", mErrCarIngr)
            mErrCarUsc = Lang.CercaVoce("ErrCarUsc", mErrCarUsc)
            mFileStr = Lang.CercaVoce("FileStr", mFileStr)
            mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
            mErrSt = Lang.CercaVoce("ErrSt", mErrSt)
            mDal = Lang.CercaVoce("Dal", mDal)
            mAl = Lang.CercaVoce("Al", mAl)
            mTipoStr = Lang.CercaVoce("TipoStr", mTipoStr)
            mIDStr = Lang.CercaVoce("IDStr", mIDStr)
            mRepTitle = Lang.CercaVoce("RepTitle", mRepTitle)
            mUtenteStr = Lang.CercaVoce("UtenteStr", mUtenteStr)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            bCerca.ToolTipText = Lang.CercaVoce("bCerca", bCerca.ToolTipText)
            lDa.Text = Lang.CercaVoce("lDa", lDa.Text)
            lA.Text = Lang.CercaVoce("lA", lA.Text)
            lTipo.Text = Lang.CercaVoce("lTipo", lTipo.Text)
            lId.Text = Lang.CercaVoce("lId", lId.Text)
            bCambiaStato.ToolTipText = Lang.CercaVoce("bCambiaStato", bCambiaStato.ToolTipText)
            gbStato.Text = Lang.CercaVoce("gbStato", gbStato.Text)
            For i As Integer = 0 To dgwStato.Columns.Count - 1
                ' Column headers use keys "dgwStato1" to "dgwStato6"; the report headers are
                ' copied from them when printing.
                dgwStato.Columns(i).HeaderText = Lang.CercaVoce("dgwStato" & i + 1, dgwStato.Columns(i).HeaderText)
            Next
        End If
        ' The message box caption is shared with other forms and is read from the "Generali"
        ' section.
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
    End Sub
End Class
