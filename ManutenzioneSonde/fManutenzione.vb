' Windows form that lists probe maintenance interventions in a date range, filtered by probe type,
' ID and, when group filtering is on, by the user's groups. It also lets the user record a new
' intervention, print the list or export it. Load fills the type combo, loads the input and output
' lists, hands them and the user to the maintenance list and runs the first search; each search
' copies the filters into that list, reloads it and rebuilds the grid. Printing and export both
' rebuild print rows from the grid cells and bind them to a Crystal Reports document, so they
' report exactly what the grid shows. Every button raises UserActive first; the host learns of
' changed deadlines and finished exports through ScadenzeCambiate and Export.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports GestioneUtenti

Public Class fManutenzione
    Implements ILanguage

    Public Event ScadenzeCambiate()
    Public Event UserActive()
    Public Event Export(ByVal ExpDir As String)

#Region "Proprietà private"
    ''' <summary>
    ''' Holds both the search filters and the loaded results: CaricaDati writes the filters,
    ''' RefreshGrid reads Tipi, and PopolaCollection reads the filters back for the report header.
    ''' </summary>
    Private mListaManutenzione As New cListaManut

    Private mConnectionString As String
    ''' <summary>
    ''' The default window runs from one year before the form was created up to that moment; Load
    ''' shows these values in the text boxes, and CaricaDati reads them back from there.
    ''' </summary>
    Private mInizio As DateTime = Now.AddYears(-1)
    Private mFine As DateTime = Now
    Private mExportDir As String = ""
    Private ActRow As Int32

    ''' <summary>
    ''' Shortens the culture's year to two digits, e.g. "dd/MM/yyyy" becomes "dd/MM/yy", and "
    ''' HH:mm:ss" is appended wherever dates are shown.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mLang As cLanguage

    ''' <summary>
    ''' Rebuilt by PopolaCollection on each print or export and cleared afterwards.
    ''' </summary>
    Private mTipiStampa As Collection

    ''' <summary>
    ''' The input and output configurations serve two purposes: resolving an ID's groups for
    ''' visibility and filling the ID combo. Both are loaded in Load.
    ''' </summary>
    Private mListaIngressi As New cListaIngressi
    Private mListaUscite As New cConfUscite

    Private mUtente As New cUtente
    Private mAbilitaGruppi As Boolean

    'Stringhe
    Private mTutti As String = "TUTTI"
    ''' <summary>
    ''' These defaults are shown until UpdateLanguage replaces them with entries from the language
    ''' file.
    ''' </summary>
    Private mInizioStr As String = "Il campo Inizio Ricerca deve essere una data valida."
    Private mFineStr As String = "Il campo Fine Ricerca deve essere una data valida."
    Private mMsgBoxCap As String = "Attenzione"
    Private mErrCar As String = "Errore nel caricamento dei dati di manutenzione: "
    Private mErrCarIngr As String = "Errore nel caricamento della lista degli ingressi. "
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mFileStr As String = "InterventiManutenzione"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mErrSt As String = "Errore nella stampa: "
    Private mTipoStr As String = ", tipo sonda: "
    Private mIDStr As String = ", ID: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Interventi Manutenzione"
    Private mUtenteStr As String = "UTENTE: "


#End Region

#Region "Proprietà Pubbliche"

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

    Public Property ExportDir() As String
        Get
            Return mExportDir
        End Get
        Set(ByVal value As String)
            mExportDir = value
        End Set
    End Property
#End Region

#Region "Proprietà Pubbliche"
    ''' <summary>
    '''  Carica gli interventi.
    ''' </summary>
    ''' <returns>True se caricamento avvenuto.</returns>
    ''' <remarks></remarks>
    Public Function CaricaDati() As Boolean
        Dim Result As Boolean = True

        'Controllo date
        If IsDate(tbDa.Text.Trim) Then
            ' Text that IsDate rejects only shows a message; the previous value is kept and the
            ' search still runs with it.
            mInizio = tbDa.Text.Trim
        Else
            MsgBox(mInizioStr, MsgBoxStyle.Information, Me.Text)
        End If

        If IsDate(tbA.Text.Trim) Then
            mFine = tbA.Text.Trim
        Else
            MsgBox(mFineStr, MsgBoxStyle.Information, Me.Text)
        End If

        'Controllo tipo
        If cbTipoSonda.SelectedIndex >= 0 Then
            ' Combo index 0 is mTutti, so the shift maps it to -1 for all types, while index 1
            ' becomes type 0, index 2 type 1, and so on.
            mListaManutenzione.TipoSonda = cbTipoSonda.SelectedIndex - 1
        End If

        'Controllo ID
        If cbID.SelectedIndex >= 0 Then
            ' The combo text is passed as is, so choosing the first item sends the mTutti text.
            mListaManutenzione.Ingresso = cbID.Text.Trim
        End If

        mListaManutenzione.Inizio = mInizio
        mListaManutenzione.Fine = mFine

        ' On failure the grid is left untouched and the message comes from the list's ExMessage.
        Result = mListaManutenzione.CaricaDati

        If Not Result Then
            MsgBox(mErrCar & mListaManutenzione.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Else
            RefreshInterventi()
        End If

        Return Result
    End Function
#End Region

#Region "Funzioni Private"
    ''' <summary>
    ''' Aggiorna griglia interventi.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshInterventi()
        Me.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Scrive nella griglia delle scadenze l'elemento passato.
    ''' </summary>
    ''' <param name="iMan">Oggetto da mostrare in griglia.</param>
    ''' <remarks></remarks>
    Private Sub ScriviElementoGriglia(ByVal iMan As cManut)
        With dgwInterventi.Rows
            ' This column order is relied on by PopolaCollection, which reads cells 0 to 8 by
            ' position, and by the report fields Campo1 to Campo9.
            .Add(New Object() {iMan.TempoInizio.ToString(mDateFormat & " HH:mm:ss"), iMan.TempoFine.ToString(mDateFormat & " HH:mm:ss"), StringaTipoSonda(iMan.TipoSonda), iMan.ID, StringaTipoIntervento(iMan.TipoIntervento), iMan.CalibrazioneAlterata, iMan.ValiditaCalibrazione, iMan.Utente, iMan.Note})
        End With
    End Sub

    ''' <summary>
    ''' Aggiorna la griglia delle scadenze.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshGrid()
        Dim NumInterval As Int32 = 1
        Dim NumColIntervStd As Int32 = -1

        'Pulisco tutto
        dgwInterventi.Rows.Clear()

        'Inserisco tutte le manutenzione con relativo stato.
        For Each XMan As cManut In mListaManutenzione.Tipi.Values
            With XMan
                ' With group filtering on, an intervention whose ID is found in the input or
                ' output configuration is shown only if the user belongs to one of its groups; IDs
                ' not found there are shown anyway.
                If Me.mAbilitaGruppi Then
                    ' Any probe type other than TS_INPUT is looked up among the outputs.
                    If .TipoSonda = TIPO_SONDA.TS_INPUT Then
                        If mListaIngressi.Tipi.Contains(.ID) Then
                            Dim MyIng As cMainIngresso = mListaIngressi.Tipi.Item(.ID)
                            'Se l'allarme è incluso nei gruppi dell'utente allora è visibile.
                            If mUtente.AppartieneForza(MyIng.Gruppi) Then
                                ScriviElementoGriglia(XMan)
                            End If
                        Else
                            ScriviElementoGriglia(XMan)
                        End If
                    Else
                        If mListaUscite.Tipi.Contains(.ID) Then
                            Dim MyUsc As cUscita = mListaUscite.Tipi.Item(.ID)
                            'Se l'allarme è incluso nei gruppi dell'utente allora è visibile.
                            If mUtente.AppartieneForza(MyUsc.Gruppi) Then
                                ScriviElementoGriglia(XMan)
                            End If
                        Else
                            ScriviElementoGriglia(XMan)
                        End If
                    End If
                Else
                    ScriviElementoGriglia(XMan)
                End If
            End With
        Next

        'Deseleziono forzatamente tutte le righe.
        dgwInterventi.ClearSelection()
    End Sub

    ''' <summary>
    ''' Restituisce l'ID della riga selezionata.
    ''' </summary>
    ''' <returns>ID della riga selezionata.</returns>
    ''' <remarks></remarks>
    Private Function IdRiga() As String
        If dgwInterventi.SelectedRows.Count > 0 Then
            ' Returns the first cell of the first selected row as text, or an empty string when
            ' nothing is selected.
            Return dgwInterventi.SelectedRows(0).Cells(0).Value.ToString
        Else
            Return ""
        End If
    End Function
#End Region

    ''' <summary>
    ''' Costruttore della maschera
    ''' </summary>
    ''' <param name="iConnectionString">Stringa di connessione al DB.</param>
    Public Sub New(ByVal iConnectionString As String)
        InitializeComponent()

        mConnectionString = iConnectionString
    End Sub

#Region "Gestione Eventi"

    Private Sub bIntervento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bIntervento.Click
        RaiseEvent UserActive()
        Dim MyIntervento As New InterventoDlg
        MyIntervento.ConnectionString = mConnectionString
        MyIntervento.Utente = Me.mUtente
        MyIntervento.AbilitaGruppi = Me.mAbilitaGruppi
        If mLang IsNot Nothing Then MyIntervento.UpdateLanguage(mLang)

        If MyIntervento.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' A clone is registered, so the list does not share the dialog's object.
            Dim MyMan As cManut = MyIntervento.Manut.Clone
            Dim Cambiate As Boolean
            ' Cambiate is read after the call to decide whether the host must hear that deadlines
            ' changed; Fatta reports whether the registration succeeded.
            Dim Fatta As Boolean = mListaManutenzione.RegistraIntervento(MyMan, Cambiate, mUtente)

            'Notifica inserimento intervento.
            If Cambiate Then
                RaiseEvent ScadenzeCambiate()
            End If
            If Not Fatta Then
                MsgBox(mListaManutenzione.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            End If

            'Carico seleziona e visualizzo solo da quanto è stato registrato il nuovo intervento.
            mFine = Now
            ' The text box is updated because CaricaDati takes mFine from tbA; without this the
            ' old end date would be parsed back and the new intervention could fall outside the
            ' range.
            tbA.Text = mFine.ToString(mDateFormat & " HH:mm:ss")
            Me.CaricaDati()
        End If

    End Sub

    Private Sub bEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsporta.Click
        RaiseEvent UserActive()

        Dim MyRep As New cEsporta
        Dim MyRepDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument
        MyRepDoc = New crManut
        PopolaCollection(MyRepDoc)

        ' Any other combo text leaves TipoEsporta at whatever cEsporta starts with.
        Select Case cbEsporta.Text
            Case "Excel"
                MyRep.TipoEsporta = cEsporta.TIPO_ESPORTA.EXCEL
            Case "Word"
                MyRep.TipoEsporta = cEsporta.TIPO_ESPORTA.WORD
            Case "PDF"
                MyRep.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
            Case "RTF"
                MyRep.TipoEsporta = cEsporta.TIPO_ESPORTA.RTF
        End Select

        MyRep.MyReportDocument = MyRepDoc
        MyRep.FileName = mFileStr

        ' Export is raised with the directory reported by cEsporta, which need not be the one
        ' passed in.
        If MyRep.EsportaWindows(mExportDir) Then
            RaiseEvent Export(MyRep.ExportDirectory)
        Else
            MsgBox(mErrExp & MyRep.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        ' The print rows and the report document are released whether or not the export succeeded.
        mTipiStampa.Clear()
        MyRepDoc.Close()
        MyRepDoc.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the report rows from the grid cells, so group filtering and localized type names
    ''' carry over. It sets formula fields Campo1 to Campo9 to the grid headers as single-quoted
    ''' formula strings with quotes doubled, e.g. L'ora becomes 'L''ora:'. It then fills the summary
    ''' with the search filters.
    ''' </summary>
    Private Sub PopolaCollection(ByVal IcrSt As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        Dim I As Int32, K As Int32 = 1
        mTipiStampa = New Collection

        'Creo collection
        If dgwInterventi.RowCount > 0 Then
            For I = 0 To dgwInterventi.RowCount - 1
                Dim XMan As New cManutStampa
                With XMan
                    .TempoInizio = dgwInterventi.Rows(I).Cells(0).Value.ToString
                    .TempoFine = dgwInterventi.Rows(I).Cells(1).Value.ToString
                    .TipoSonda = dgwInterventi.Rows(I).Cells(2).Value.ToString
                    .ID = dgwInterventi.Rows(I).Cells(3).Value.ToString
                    .TipoIntervento = dgwInterventi.Rows(I).Cells(4).Value.ToString
                    .CalibrazioneAlterata = SiNo(dgwInterventi.Rows(I).Cells(5).Value)
                    ' The calibration validity cell is passed as its raw value, unlike the other
                    ' cells, which are converted to text.
                    .ValiditaCalibrazione = dgwInterventi.Rows(I).Cells(6).Value
                    .Utente = dgwInterventi.Rows(I).Cells(7).Value.ToString
                    .Note = dgwInterventi.Rows(I).Cells(8).Value.ToString
                End With
                ' Collection keys must be unique, so they run K1, K2, K3 and so on in grid order.
                mTipiStampa.Add(XMan, "K" & K)
                K += 1
            Next
        End If

        'Popolo formule
        For I = 0 To 8
            'Colonne.
            IcrSt.DataDefinition.FormulaFields("Campo" & (I + 1)).Text = "'" & dgwInterventi.Columns(I).HeaderText.Replace("'", "''") & ":'"
        Next

        Dim s As String = mTutti
        ' TipoSonda -1 (all types) keeps the mTutti text; 0 or more is turned into its type name.
        If mListaManutenzione.TipoSonda > -1 Then
            s = StringaTipoSonda(mListaManutenzione.TipoSonda)
        End If

        'Imposto le proprietà dell'oggetto report.
        With IcrSt
            ' Reads the filters stored in the maintenance list by the last CaricaDati, not the
            ' current text boxes, so the header matches the grid.
            .SummaryInfo.ReportComments = mDal & mListaManutenzione.Inizio.ToString(mDateFormat & " HH:mm:ss") & mAl & mListaManutenzione.Fine.ToString(mDateFormat & " HH:mm:ss") & mTipoStr & s & mIDStr & mListaManutenzione.Ingresso
            .SummaryInfo.ReportAuthor = mUtenteStr & mUtente.Nome
            .SummaryInfo.ReportTitle = mRepTitle
            ' The data source is set last, after the formulas and summary are in place.
            .SetDataSource(mTipiStampa)
        End With
    End Sub

    Private Sub bStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStampa.Click

        Dim IcrSt As New crManut
        Dim StrConnessione As String = ""
        Dim Timeout As Int32 = 0
        Dim CrStr As String = ""

        'carica report della stampa.
        Dim file As String = "crManut.rpt"

        'Corpo della stampa.
        Dim Rs As DialogResult

        RaiseEvent UserActive()

        'Popolo il report.
        Try

            PopolaCollection(IcrSt)

            ' The report is populated before the printer dialog, so a cancelled dialog still goes
            ' through the cleanup in Finally.
            Rs = pdMan.ShowDialog

            If Rs = Windows.Forms.DialogResult.OK Then
                'mostro la finestra di dialogo per la stampa e lo stampo
                IcrSt.PrintOptions.PrinterName = pdMan.PrinterSettings.PrinterName
                ' Copies, collation and page range all come from the user's choices in the print
                ' dialog.
                IcrSt.PrintToPrinter(pdMan.PrinterSettings.Copies, pdMan.PrinterSettings.Collate, pdMan.PrinterSettings.FromPage, pdMan.PrinterSettings.ToPage)
            End If

        Catch ex As Exception
            MsgBox(mErrSt & ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Finally
            ' Cleanup runs on success, cancel and error alike.
            mTipiStampa.Clear()
            IcrSt.Close()
            IcrSt.Dispose()
        End Try

    End Sub

    Private Sub bCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCerca.Click
        RaiseEvent UserActive()
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Prepares the form on load: fills the combos, loads the inputs and then the outputs, and
    ''' wires them into the maintenance list. If either load fails it stops early, so no search is
    ''' run.
    ''' </summary>
    Private Sub fManutenzione_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'carico combo tipo ingresso
        cbTipoSonda.Items.Clear()
        cbTipoSonda.Items.Add(mTutti)
        Dim I As Int32
        For I = 0 To StringaTipoSonda.Length - 1
            cbTipoSonda.Items.Add(StringaTipoSonda(I))
        Next
        ' Selecting index 0 fires cbTipoSonda_SelectedIndexChanged before the lists are loaded;
        ' case 0 does not touch them.
        cbTipoSonda.SelectedIndex = 0

        tbDa.Text = mInizio.ToString(mDateFormat & " HH:mm:ss")
        tbA.Text = mFine.ToString(mDateFormat & " HH:mm:ss")

        mListaIngressi.ConnectionString = mConnectionString
        If Not mListaIngressi.CaricaDati Then
            MsgBox(mErrCarIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If

        'NOTA: L'ORDINE DEVE ESSERE ESATTAMENTE QUESTO
        mListaUscite.ConnectionString = mConnectionString
        If Not mListaUscite.CaricaDati Then
            MsgBox(mErrCar & mListaUscite.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If

        ' The maintenance list must receive the inputs, outputs, user and connection string before
        ' the final CaricaDati uses them.
        mListaManutenzione.ListaIngressi = mListaIngressi
        mListaManutenzione.ListaUscite = mListaUscite
        mListaManutenzione.Utente = mUtente

        mListaManutenzione.ConnectionString = mConnectionString
        ' Only users above LU_OPERATORE can record new work.
        If mUtente.Livello > cUtente.LIVELLO_UTENTE.LU_OPERATORE Then
            bIntervento.Enabled = True
        Else
            bIntervento.Enabled = False
        End If

        ' The first export format in the combo is the default.
        cbEsporta.SelectedIndex = 0

        Me.CaricaDati()
    End Sub

    ''' <summary>
    ''' Rebuilds the ID combo for the chosen probe type, always starting with mTutti. Index 1 lists
    ''' input IDs and index 2 output IDs, both limited to the user's groups when group filtering is
    ''' on; index 0 offers only mTutti.
    ''' </summary>
    Private Sub cbTipoSonda_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTipoSonda.SelectedIndexChanged
        cbID.Items.Clear()
        cbID.Items.Add(mTutti)

        Select Case cbTipoSonda.SelectedIndex
            Case 0
            Case 1
                For Each XIng As cMainIngresso In mListaIngressi.Tipi.Values
                    If Me.mAbilitaGruppi Then
                        'Filtro il gruppo solo se non sono amministratore.
                        If mUtente.AppartieneForza(XIng.Gruppi) Then cbID.Items.Add(XIng.ID)
                    Else
                        cbID.Items.Add(XIng.ID)
                    End If
                Next

            Case 2
                For Each XOut As cUscita In Me.mListaUscite.Tipi.Values
                    If Me.mAbilitaGruppi Then
                        'Filtro il gruppo solo se non sono amministratore.
                        If mUtente.AppartieneForza(XOut.Gruppi) Then cbID.Items.Add(XOut.ID)
                    Else
                        cbID.Items.Add(XOut.ID)
                    End If
                Next
        End Select

        ' Because mTutti is always added, the combo is never empty here and its first item is
        ' selected.
        If cbID.Items.Count > 0 Then
            cbID.SelectedIndex = 0
        Else
            cbID.Text = ""
            cbID.SelectedIndex = -1
        End If


    End Sub

#End Region

#Region "Gestione Linguaggio"
    ''' <summary>
    ''' The language is kept in mLang so InterventoDlg can be translated the same way. Each lookup
    ''' passes the current text as the fallback, so entries missing from the file leave existing
    ''' text unchanged.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        mLang = Lang
        Me.mListaManutenzione.UpdateLanguage(Lang)

        With Lang
            If .SetSection("fManutenzione") Then

                ' Items already added to the combos keep the old mTutti text; only later rebuilds
                ' use the new one.
                mTutti = .CercaVoce("Tutti", mTutti)
                mInizioStr = .CercaVoce("InizioStr", mInizioStr)
                mFineStr = .CercaVoce("FineStr", mFineStr)
                mErrCar = .CercaVoce("ErrCar", mErrCar)
                mErrCarIngr = .CercaVoce("ErrCarIngr", mErrCarIngr)
                mFileStr = .CercaVoce("FileStr", mFileStr)
                mErrExp = .CercaVoce("ErrExp", mErrExp)
                mErrSt = .CercaVoce("ErrSt", mErrSt)

                mDal = .CercaVoce("Dal", mDal)
                mAl = .CercaVoce("Al", mAl)
                mTipoStr = .CercaVoce("TipoStr", mTipoStr)
                mIDStr = .CercaVoce("IDStr", mIDStr)
                mRepTitle = .CercaVoce("RepTitle", mRepTitle)
                mUtenteStr = .CercaVoce("UtenteStr", mUtenteStr)

                Me.Text = .CercaVoce("Title", Me.Text)
                bCerca.ToolTipText = .CercaVoce("bCerca", bCerca.ToolTipText)
                lDa.Text = .CercaVoce("lDa", lDa.Text)
                lA.Text = .CercaVoce("lA", lA.Text)
                lTipo.Text = .CercaVoce("lTipo", lTipo.Text)
                lId.Text = .CercaVoce("lId", lId.Text)
                bIntervento.ToolTipText = .CercaVoce("bIntervento", bIntervento.ToolTipText)
                gbInterventi.Text = .CercaVoce("gbInterventi", gbInterventi.Text)

                For I As Int32 = 0 To dgwInterventi.Columns.Count - 1
                    ' Headers are looked up as dgwInterventi1, dgwInterventi2 and so on; the
                    ' translated headers also become the report column labels through
                    ' PopolaCollection.
                    dgwInterventi.Columns(I).HeaderText = .CercaVoce("dgwInterventi" & (I + 1), dgwInterventi.Columns(I).HeaderText)
                Next

            End If

            If .SetSection("Generali") Then
                ' The message box caption is shared with other forms through the Generali section.
                mMsgBoxCap = .CercaVoce("MsgBoxCap", mMsgBoxCap)
            End If

        End With
    End Sub

#End Region

End Class
