' A form that lists the alarm history in a grid, filtered by a date range, an input and an alarm
' type, and that exports or prints the listed rows as a report. On load, CaricaDati fills the
' filter controls and the input list, then PrCaricaDati copies the filters into mListaStorico,
' loads it and rebuilds the grid through RefreshGrid and ScriviElementoGriglia. When AbilitaGruppi
' is on, both the input combo and the grid keep only inputs whose groups pass
' mUtente.AppartieneForza. Export and print both rebuild the grid rows into mTipiStampa through
' PopolaCollection, bind it to a report, and then clear it. UpdateLanguage swaps the message and
' caption strings.
Imports ConfigurazioneCanali, ClassiBase, GestioneUtenti

Public Class fStoricoAllarmi
    Implements ClassiBase.ILanguage


#Region " Variabili e so via dicendo..."
    ''' <summary>
    ''' Shared with both lists through the ConnectionString setter, so it has to be set before the
    ''' form loads.
    ''' </summary>
    Private mConnStr As String
    ''' <summary>
    ''' Holds both the search filters and the loaded alarms. The report header reads its Inizio,
    ''' Fine, Ingresso and Allarme, so it shows the last search that ran, not what the text boxes
    ''' hold now.
    ''' </summary>
    Private mListaStorico As New cListaStorico
    ''' <summary>
    ''' Used three ways: to fill the input combo, for the description tooltips in grid column 2, and
    ''' for the group check on each alarm's input.
    ''' </summary>
    Private mListaIngressi As New cListaIngressi
    Private mUtente As New cUtente
    ''' <summary>
    ''' Read when the input combo is filled and whenever the grid is rebuilt, so it must be set
    ''' before the form loads to affect the first listing.
    ''' </summary>
    Private mAbilitaGruppi As Boolean
    Public Event UserActive()
    Public Event Export(ByVal ExpDir As String)

    ' commenti su report...
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")

    ' variabili per il salvataggio su file di testo
    ' le variabili prendono il nome da quelle usate per il FLAT FILE dei dati
    Private LineName As String
    Private LineUnit As String = ""
    Private LineValues As String = ""
    Private tempStrCan As String = ""
    Private tempStrDate As String = ""
    Private NumLine As Integer = 0
    Private NumFile As Integer = 0
    Private MyStream As System.IO.StreamWriter

    'variabile di supporto per l'inserimento di numeri univoci nella collection della stampa
    Private mtempInt As Integer = 1

    'collection utilizzata per esportare gli allarmi su crystal report
    Private mTipiStampa As Collection
    Private mExportDirectory As String = "c:\"

    ' stringhe per la gestione della lingua
    Private mTutti As String = "TUTTI"
    ''' <summary>
    ''' These strings are defaults that UpdateLanguage may replace. mTutti is also the first item of
    ''' both filter combos, and its text goes into the search filter unchanged.
    ''' </summary>
    Private mInizioStr As String = "Il campo Inizio Ricerca deve essere una data valida."
    Private mFineStr As String = "Il campo Fine Ricerca deve essere una data valida."
    Private mMsgBoxCap As String = "Attenzione"
    Private mErrCar As String = "Errore nel caricamento dello storico degli allarmi: "
    Private mErrCarIngr As String = "Errore nel caricamento della lista degli ingressi. "
    Private mFileStr As String = "Allarmi"
    Private mErrExp As String = "Errore nell'esportazione. "
    Private mErrSt As String = "Errore nella stampa: "
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mIngrStr As String = ", ingresso: "
    Private mAllStr As String = ", allarme: "
    Private mRepTitle As String = "Ralravik Telecontrollo - Allarmi"
    Private mUtenteStr As String = "UTENTE: "
#End Region

#Region "Proprieta delle Form"

    ''' <summary>
    ''' The setter pushes the value into both lists, so they always share one connection string.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal Value As String)
            mConnStr = Value
            mListaStorico.ConnectionString = mConnStr
            mListaIngressi.ConnectionString = mConnStr
        End Set
    End Property

    ''' <summary>
    ''' Supplies the group check and the author line of the report.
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
    ''' Passed to cEsporta.EsportaWindows as the target folder, whose default is the root of drive
    ''' C.
    ''' </summary>
    Public Property ExportDirectory() As String
        Get
            Return mExportDirectory
        End Get
        Set(ByVal Value As String)
            mExportDirectory = Value
        End Set
    End Property

#End Region


    Private Sub fStoricoAllarmi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CaricaDati()
    End Sub

    ''' <summary>
    ''' Sets the default range to the last 24 hours in short-date-with-two-digit-year form. For
    ''' example, the pattern dd/MM/yyyy becomes dd/MM/yy, giving 09/03/24 14:00:00 to 10/03/24
    ''' 14:00:00. Both combos are filled before PrCaricaDati because it reads their text. The first
    ''' item of cbEsporta must already exist from the designer.
    ''' </summary>
    Public Sub CaricaDati()
        tbInizio.Text = Now.AddDays(-1).ToString(mDateFormat & " HH:mm:ss")
        tbFine.Text = Now.ToString(mDateFormat & " HH:mm:ss")

        cbAll.Items.Clear()
        cbAll.Items.Add(mTutti)
        cbAll.Items.Add("H")
        cbAll.Items.Add("HH")
        cbAll.Items.Add("L")
        cbAll.Items.Add("LL")
        cbAll.Items.Add("C")
        cbAll.SelectedIndex = 0

        ' The input list must be loaded before the search, because RefreshGrid looks up each
        ' alarm's input in it.
        CaricaListaIngressi()
        If cbIngr.Items.Count > 0 Then cbIngr.SelectedIndex = 0
        PrCaricaDati()

        cbEsporta.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Adds one grid row. Date.MinValue marks an acceptance or end time that is not set, and such a
    ''' time shows as a blank cell. Column 0 holds the running counter mtempInt, not an alarm
    ''' identifier.
    ''' </summary>
    Private Sub ScriviElementoGriglia(ByVal myAll As cAllarme)
        Dim Codice As String
        Dim tempDate As Date = Date.MinValue
        Dim AcceDate As String, FineDate As String, sType As String
        With myAll
            If .TempoAccettazione = tempDate Then
                AcceDate = ""
            Else
                AcceDate = .TempoAccettazione.ToString(mDateFormat & " HH:mm:ss")
            End If
            If .TempoFine = tempDate Then
                FineDate = ""
            Else
                FineDate = .TempoFine.ToString(mDateFormat & " HH:mm:ss")
            End If

            sType = StringaTipoAllarme(.TipoAllarme)
            ' A code is shown only for alarms of type Errore_Com, and its description becomes the
            ' tooltip on column 7.
            If myAll.TipoAllarme = cIngresso.TIPO_ALLARME.Errore_Com Then
                Codice = myAll.Codice.ToString()
            Else
                Codice = ""
            End If

            ' The column order here (0 counter through 8 note) is the order PopolaCollection reads
            ' back by index, so the two must change together.
            dgwStorico.Rows.Add(mtempInt, .TempoInizio.ToString(mDateFormat & " HH:mm:ss"), .Ingresso, sType, AcceDate, FineDate, .Utente, Codice, .Note)
            If myAll.TipoAllarme = cIngresso.TIPO_ALLARME.Errore_Com Then
                ' The row just added is the last one, so RowCount - 1 addresses it.
                With dgwStorico.Rows()(dgwStorico.RowCount - 1)
                    .Cells(7).ToolTipText = myAll.ErrDescr
                End With
            End If
            If mListaIngressi.Tipi.Contains(.Ingresso) Then
                Dim tempIng As cMainIngresso = mListaIngressi.Tipi(.Ingresso)
                dgwStorico.Rows()(dgwStorico.RowCount - 1).Cells(2).ToolTipText = tempIng.Descrizione
            End If
            mtempInt += 1
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from mListaStorico and restarts the counter at 1, which keeps counters,
    ''' and so print keys, unique. With groups enabled, an alarm whose input is missing from
    ''' mListaIngressi is still shown; only known inputs outside the user's groups are hidden.
    ''' </summary>
    Private Sub RefreshGrid()
        Dim i As Integer = 1, idSel As Integer = -1

        dgwStorico.Rows.Clear()
        mtempInt = 1
        For Each myAll As cAllarme In mListaStorico.Tipi.Values
            With myAll
                If mAbilitaGruppi Then
                    If mListaIngressi.Tipi.Contains(.Ingresso) Then
                        Dim tempIng As cMainIngresso = mListaIngressi.Tipi(.Ingresso)
                        If mUtente.AppartieneForza(tempIng.Gruppi) Then
                            ScriviElementoGriglia(myAll)
                        End If


                    Else
                        ScriviElementoGriglia(myAll)
                    End If
                Else
                    ScriviElementoGriglia(myAll)
                End If
            End With
        Next

        ' Clears the selection the grid makes by default after filling, so no row appears picked.
        If dgwStorico.SelectedRows.Count > 0 Then
            For j As Integer = 0 To dgwStorico.SelectedRows.Count - 1
                dgwStorico.SelectedRows(j).Selected = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the counter from column 0 of the first selected row, or an empty string when nothing
    ''' is selected.
    ''' </summary>
    Private Function IdRiga() As String
        If dgwStorico.SelectedRows.Count > 0 Then
            Return dgwStorico.SelectedRows(0).Cells(0).Value.ToString
        Else
            Return ""
        End If
    End Function


#Region "GESTIONE TOOLBAR e Chiusura (aggiornamento tabella)"


    Private Sub ApriToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApriToolStripButton1.Click
        RaiseEvent UserActive()
        PrCaricaDati()
    End Sub

    ''' <summary>
    ''' An unparsable date shows a message but does not stop the search: the list keeps its previous
    ''' Inizio or Fine. CDate parses in the current culture, the same culture that produced
    ''' mDateFormat.
    ''' </summary>
    Private Sub PrCaricaDati()
        If IsDate(tbInizio.Text.Trim) Then
            mListaStorico.Inizio = CDate(tbInizio.Text.Trim)
        Else
            MsgBox(mInizioStr, MsgBoxStyle.Information, Me.Text)
        End If

        If IsDate(tbFine.Text.Trim) Then
            mListaStorico.Fine = CDate(tbFine.Text.Trim)
        Else
            MsgBox(mFineStr, MsgBoxStyle.Information, Me.Text)
        End If

        If cbIngr.SelectedIndex >= 0 Then
            mListaStorico.Ingresso = Trim(cbIngr.Text)
        End If

        If cbAll.SelectedIndex >= 0 Then
            mListaStorico.Allarme = Trim(cbAll.Text)
        End If

        ' On a load failure the message is shown and the grid is still rebuilt from whatever the
        ' list now holds.
        If Not mListaStorico.CaricaDati Then
            MsgBox(mErrCar & mListaStorico.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' The combo is refilled even when loading fails, so it always has at least the all entry at
    ''' index 0. The return value reports the load result.
    ''' </summary>
    Private Function CaricaListaIngressi() As Boolean
        Dim Result As Boolean = True

        Result = mListaIngressi.CaricaDati()

        If Not Result Then
            MsgBox(mErrCarIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        cbIngr.Items.Clear()
        cbIngr.Items.Add(mTutti)

        If mAbilitaGruppi Then
            For Each myIng As cMainIngresso In mListaIngressi.Tipi.Values
                If mUtente.AppartieneForza(myIng.Gruppi) Then
                    cbIngr.Items.Add(myIng.ID)
                End If
            Next
        Else
            For Each myIng As cMainIngresso In mListaIngressi.Tipi.Values
                cbIngr.Items.Add(myIng.ID)
            Next
        End If
        Return Result
    End Function

#End Region


    ''' <summary>
    ''' Builds a report from the current grid rows and writes it to mExportDirectory. A combo text
    ''' other than the four listed leaves TipoEsporta at whatever cEsporta starts with. On success,
    ''' Export is raised with the folder cEsporta reports back. The collection is cleared and the
    ''' report is closed on both outcomes.
    ''' </summary>
    Private Sub bEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsporta.Click
        Dim Exp As cEsporta
        Dim tempStampa As crAllarmi
        Dim tempRep As CrystalDecisions.CrystalReports.Engine.ReportDocument

        RaiseEvent UserActive()

        Exp = New cEsporta
        tempStampa = New crAllarmi
        tempRep = tempStampa
        PopolaCollection(tempRep)

        ' imposto tipo e nome file
        Select Case cbEsporta.Text
            Case "Excel" : Exp.TipoEsporta = cEsporta.TIPO_ESPORTA.EXCEL
            Case "Word" : Exp.TipoEsporta = cEsporta.TIPO_ESPORTA.WORD
            Case "PDF" : Exp.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
            Case "RTF" : Exp.TipoEsporta = cEsporta.TIPO_ESPORTA.RTF
        End Select

        Exp.MyReportDocument = tempRep
        Exp.FileName = mFileStr


        If Exp.EsportaWindows(mExportDirectory) Then
            RaiseEvent Export(Exp.ExportDirectory)
        Else
            MsgBox(mErrExp & Exp.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        mTipiStampa.Clear()
        tempRep.Close()
        tempRep.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for a printer, then prints with the chosen copies, collation and page range. The
    ''' Finally block clears the collection and releases the report even when the dialog is
    ''' cancelled or printing throws.
    ''' </summary>
    Private Sub bStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStampa.Click
        Dim AllStampa As New crAllarmi
        Dim Result As DialogResult
        Dim PrintString As String = "", index As Integer = 0
        Dim sDate As String

        'impostazione della stampa
        '------------------
        sDate = ""

        Dim ReportString As String = "crAllarmi.rpt"

        RaiseEvent UserActive()
        Try
            PopolaCollection(AllStampa)

            Result = pdAll.ShowDialog()
            If Result = Windows.Forms.DialogResult.OK Then
                AllStampa.PrintOptions.PrinterName = pdAll.PrinterSettings.PrinterName
                AllStampa.PrintToPrinter(pdAll.PrinterSettings.Copies, pdAll.PrinterSettings.Collate, pdAll.PrinterSettings.FromPage, pdAll.PrinterSettings.ToPage)
            End If
        Catch ex As Exception
            MsgBox(mErrSt & ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Finally
            mTipiStampa.Clear()
            AllStampa.Close()
            AllStampa.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Makes a fresh collection on every call and copies grid columns 0 to 7 as text into
    ''' cAllarmeStampa items; the note column is not copied. Each item's key is "K" plus the row
    ''' counter, so a repeated counter would make Add throw.
    ''' </summary>
    Private Sub PopolaCollection(ByVal crAll As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        Dim tempAllStampa As cAllarmeStampa
        Dim i As Integer, numColonne As Integer

        'popola collection
        mTipiStampa = New Collection
        If dgwStorico.RowCount > 0 Then
            For i = 0 To dgwStorico.RowCount - 1
                tempAllStampa = New cAllarmeStampa
                With tempAllStampa
                    .ID = dgwStorico.Rows(i).Cells(0).Value.ToString
                    .TempoInizio = dgwStorico.Rows(i).Cells(1).Value.ToString
                    .Ingresso = dgwStorico.Rows(i).Cells(2).Value.ToString
                    .TipoAllarme = dgwStorico.Rows(i).Cells(3).Value.ToString
                    .TempoAccettazione = dgwStorico.Rows(i).Cells(4).Value.ToString
                    .TempoFine = dgwStorico.Rows(i).Cells(5).Value.ToString
                    .Utente = dgwStorico.Rows(i).Cells(6).Value.ToString
                    .Codice = dgwStorico.Rows(i).Cells(7).Value.ToString
                End With
                mTipiStampa.Add(tempAllStampa, "K" & tempAllStampa.ID)
            Next
        End If


        'compilazione dei commenti e titoli su report
        'intestazioni delle colonne
        For numColonne = 0 To 7
            ' Sets formula fields Campo1 to Campo8 to the grid headers as quoted report string
            ' literals, with embedded quotes doubled. For example, l'ora becomes 'l''ora'.
            crAll.DataDefinition.FormulaFields.Item("Campo" & numColonne + 1).Text = "'" & dgwStorico.Columns(numColonne).HeaderText.Replace("'", "''") & "'"
        Next

        ' commenti su report
        crAll.SummaryInfo.ReportComments = mDal & mListaStorico.Inizio.ToString(mDateFormat & " HH:mm:ss") & mAl & _
            mListaStorico.Fine.ToString(mDateFormat & " HH:mm:ss") & mIngrStr & mListaStorico.Ingresso & mAllStr & mListaStorico.Allarme

        ' autore e titolo
        crAll.SummaryInfo.ReportAuthor = mUtenteStr & mUtente.Nome
        ' The title is the mRepTitle string, which UpdateLanguage may replace.
        crAll.SummaryInfo.ReportTitle = mRepTitle

        ' assegna la collection al report
        crAll.SetDataSource(mTipiStampa)
    End Sub

#Region " Interface ILanguage "

    ''' <summary>
    ''' Each CercaVoce call gets the current value as its fallback, so a missing key keeps the
    ''' existing text. Grid columns 0 to 8 map to keys dgwStoricoCol1 to dgwStoricoCol9. A new
    ''' mTutti reaches the combos only the next time CaricaDati refills them.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("fStoricoAllarmi") Then
            mTutti = Lang.CercaVoce("Tutti", mTutti)
            mInizioStr = Lang.CercaVoce("InizioStr", mInizioStr)
            mFineStr = Lang.CercaVoce("FineStr", mFineStr)
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrCarIngr = Lang.CercaVoce("ErrCarIngr", mErrCarIngr)
            mFileStr = Lang.CercaVoce("FileStr", mFileStr)
            mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
            mErrSt = Lang.CercaVoce("ErrSt", mErrSt)
            mDal = Lang.CercaVoce("Dal", mDal)
            mAl = Lang.CercaVoce("Al", mAl)
            mIngrStr = Lang.CercaVoce("IngrStr", mIngrStr)
            mAllStr = Lang.CercaVoce("AllStr", mAllStr)
            mRepTitle = Lang.CercaVoce("RepTitle", mRepTitle)
            mUtenteStr = Lang.CercaVoce("UtenteStr", mUtenteStr)

            Me.Text = Lang.CercaVoce("Title", Me.Text)


            ' toolbar
            bEsporta.ToolTipText = Lang.CercaVoce("bEsporta", bEsporta.ToolTipText)
            ToolStripLabel1.Text = Lang.CercaVoce("label1", ToolStripLabel1.Text)
            ToolStripLabel2.Text = Lang.CercaVoce("label2", ToolStripLabel2.Text)
            ToolStripLabel3.Text = Lang.CercaVoce("label3", ToolStripLabel3.Text)
            ToolStripLabel4.Text = Lang.CercaVoce("label4", ToolStripLabel4.Text)

            ' colonne griglia
            For c As Integer = 0 To 8
                dgwStorico.Columns(c).HeaderText = Lang.CercaVoce("dgwStoricoCol" & CStr(c + 1), dgwStorico.Columns(c).HeaderText)
            Next

        End If

        ' Captions shared with other forms come from the Generali section.
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            ApriToolStripButton1.ToolTipText = Lang.CercaVoce("bCerca", ApriToolStripButton1.ToolTipText)
            bStampa.ToolTipText = Lang.CercaVoce("bStampa", bStampa.ToolTipText)
        End If

        ' Passed on so the alarm list can localise its own texts.
        mListaStorico.UpdateLanguage(Lang)
    End Sub

#End Region

End Class
