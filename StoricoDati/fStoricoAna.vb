Imports WindowsControlLibrary1.CtlState
Imports WindowsControlLibrary1
Imports ConfigurazioneCanali
Imports ConfigurazioneDB
Imports GestioneUtenti
Imports ClassiBase


''' <summary>
''' History chart window for one trend page at a time: up to three channels (page slots 0-2) and up
''' to four alarm thresholds (slots 0-3), shown on MyGraph and listed in clbTrend, where each row
''' can hide or show its series.
''' </summary>
Public Class fStoricoAna
    Implements ILanguage

    'Connection string alle tabelle dati
    Private mConnStr As String
    'Connection string alle tabelle dati dell'archivio in uso
    Private mMyConnStr As String
    'Data source
    Private mDataSource As String
    'Archivio attualmente visualizzato
    Private mArchive As String = "CEAMTF"

    'Handler dell'evento che notifica che l'utente ha fatto qualcosa
    Public Event UserActive()

    'Handler dell'evento che notifica l'avvenuta esportazione (ho passato la directory di export)
    Public Event Export(ByVal ExpDir As String)


#Region " Proprietà "

    ''' <summary>
    ''' Connection string utilizzata per l'accesso ai valori storicizzati
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ConnectionString = mConnStr
        End Get
        Set(ByVal Value As String)
            ' Setting the base string also resets the per-archive string, but mArchive is left as
            ' it was. The chart only picks up the new string at Load or when an archive is chosen.
            mConnStr = Value
            mMyConnStr = Value
        End Set
    End Property

    ''' <summary>
    ''' Data Source utilizzata per l'accesso alla configurazione dello storico
    ''' </summary>
    Public Property DataSource() As String
        Get
            DataSource = mDataSource
        End Get
        Set(ByVal Value As String)
            mDataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Indica se gli ingressi visualizzati possono essere visualizzati
    ''' su applicazioni diverse
    ''' </summary>
    ''' <remarks>Deve contenere lo stesso valore assegnato a cGestForm</remarks>
    Public Property AbilitaGruppi() As Boolean
        Get
            AbilitaGruppi = mAbilitaGruppi
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaGruppi = Value
        End Set
    End Property

    ''' <summary>
    ''' Directory di default per l'esportazione dei dati
    ''' </summary>
    Public Property ExportDirectory() As String
        Get
            ExportDirectory = mExportDirectory
        End Get
        Set(ByVal Value As String)
            mExportDirectory = Value
        End Set
    End Property

#End Region

#Region " Variabili Private "

    ''' <summary>
    ''' Four elements each. Channels only ever use indexes 0-2, while alarms use 0-3.
    ''' </summary>
    Private Canale(3) As WindowsControlLibrary1.CtlState.Canale
    Private Allarme(3) As WindowsControlLibrary1.CtlState.Allarme
    Private mTipoEx As TIPO_ESPORTA

    'Lista delle pagine
    Private mListaPagine As cConfTrend
    'Lista degli ingressi storicizzati
    Private mIngressi As cListaIngressi
    'Pagina da visualizzare
    Private mMyPag As cPaginaTrend
    'Utente connesso
    Private mUtente As cUtente
    'Indica se gli ingressi visualizzati possono essere visualizzati
    'su applicazioni diverse
    Private mAbilitaGruppi As Boolean
    'Questo array contiene sempre in ciascuna posizione
    'la posizione da leggere da 0 a 3 per i canali e 
    '4 e 5 per gli allarmi
    Private mCbRel(6) As Integer
    'Lista con tutti gli ingressi configurati (utilizzata per prendere il valore
    'del setpoint)
    Private mIngressiAll As New cConfCanali
    'Connection string alle tabelle di configurazione
    Private mConnStrConf As String
    'Numero di canali che possono essere mostrati
    Private mMyNumCanali As Integer = 0
    'Indica che la form è stata caricata e quindi si possono
    'eseguire tutte le procedure in maniera asincrona
    Private mLoad As Boolean = False
    'Indica che è il primo load
    Private mPrimo As Boolean = True
    'Directory di default di export
    Private mExportDirectory As String = "c:\"

    ''' <summary>
    ''' Smallest sampling time among the channels visible on the current page. The value 100000
    ''' means no channel has contributed yet. It drives the default zoom.
    ''' </summary>
    Private MinCamp As Integer = 100000

#End Region

#Region " Procedure e funzioni Private "

    ''' <summary>
    ''' Builds the page list. Setting the first page fires cbPagina_SelectedIndexChanged, which
    ''' draws it. mListaPagine, mIngressi and mUtente must already be set by the constructor.
    ''' </summary>
    Private Sub fStoricoAna_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mAbilita As Boolean = False

        'Carica la lista completa degli ingressi
        mIngressiAll.ConnectionString = mConnStrConf
        mIngressiAll.CaricaDati()
        'impostazione esporta
        cbExp.SelectedIndex = 0

        'Carica i dati sul grafico
        MyGraph.ConnectionString = mConnStr
        '****************************
        MyGraph.TipoCerca = TIPO_CERCA.TC_IDCAN
        '*****************************
        'Carica opzioni grafico
        MyGraph.ScalaEtichette = True
        MyGraph.ValoriEtichette = True
        MyGraph.ReportEtichette = True
        MyGraph.NumCanali = 0

        'opzioni colore sfondo
        cbSfondo.Items.Clear()
        ' The designer items are replaced with the localized strings so that cbSfondo.Text can be
        ' compared with NeroStr later. Selecting index 0 here does not redraw, because mLoad is
        ' still False.
        cbSfondo.Items.Add(NeroStr)
        cbSfondo.Items.Add(BiancoStr)
        cbSfondo.SelectedIndex = 0

        'Carica le combo con i valori di trend (solo se non sono mascherati
        cbPagina.Items.Clear()
        'Carica le liste con gli enumeratori "corretti"
        If mAbilitaGruppi Then
            mAbilita = False
        Else
            mAbilita = True
        End If

        If mAbilita Then
            'Carica quelli di tutti i gruppi
            For Each mPagina As cPaginaTrend In mListaPagine.Tipi.Values
                cbPagina.Items.Add(mPagina.Descrizione)
            Next
        Else
            'Carica solo gli ingressi del mio gruppo
            For Each mPagina As cPaginaTrend In mListaPagine.Tipi.Values
                If mPagina.Appartiene(mIngressi, mUtente) > 0 Then
                    cbPagina.Items.Add(mPagina.Descrizione)
                End If
            Next
        End If
        ' With no pages, nothing is selected and mMyPag stays Nothing, so print, preview and
        ' default zoom do nothing.
        If cbPagina.Items.Count > 0 Then
            cbPagina.SelectedIndex = 0
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the page list from the same sources as Load. Clear resets SelectedIndex to -1, so
    ''' selecting index 0 always fires a reload of the first page.
    ''' </summary>
    Public Sub CaricaDati()
        Dim mAbilita As Boolean = False

        '****************************
        MyGraph.TipoCerca = TIPO_CERCA.TC_IDCAN
        '*****************************
        MyGraph.NumCanali = 0
        'Carica le combo con i valori di trend (solo se non sono mascherati
        cbPagina.Items.Clear()
        'Carica le liste con gli enumeratori "corretti"
        If mAbilitaGruppi Then
            mAbilita = False
        Else
            mAbilita = True
        End If

        If mAbilita Then
            'Carica quelli di tutti i gruppi
            For Each mPagina As cPaginaTrend In mListaPagine.Tipi.Values
                cbPagina.Items.Add(mPagina.Descrizione)
            Next
        Else
            'Carica solo gli ingressi del mio gruppo
            For Each mPagina As cPaginaTrend In mListaPagine.Tipi.Values
                If mPagina.Appartiene(mIngressi, mUtente) > 0 Then
                    cbPagina.Items.Add(mPagina.Descrizione)
                End If
            Next
        End If
        If cbPagina.Items.Count > 0 Then
            cbPagina.SelectedIndex = 0
        End If

    End Sub

#End Region

#Region " Sub New "

    ''' <summary>
    ''' Visualizza lo storico 
    ''' </summary>
    ''' <param name="iConnectionString">Connection string alle tabelle dati in cui sono scritti i campioni</param>
    ''' <param name="iListaPagine">Lista delle pagine in cui sono suddivisi gli ingressi</param>
    ''' <param name="iIngressi">Lista degli ingressi (per visualizzare la descrizione)</param>
    ''' <param name="iUtente">Utente collegato, per capire quali ingressi sono abilitati alla visualizzazione</param>
    ''' <param name="iConnStrConf">Connection string al DB di configurazione degli ingressi</param>
    ''' <param name="iDataSource">Data source utilizzata sia per l'accesso alla configurazione dello storico che per gli archivi dello storico</param>
    Public Sub New(ByVal iConnectionString As String, ByVal iListaPagine As cConfTrend, ByVal iIngressi As cListaIngressi, ByVal iUtente As cUtente, _
                        ByVal iConnStrConf As String, ByVal iDataSource As String)
        ' Only stores references and strings here. Data is loaded in Load, so the caller can still
        ' set properties such as AbilitaGruppi in between.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        'In mConnStr metto la connection string senza name host 
        'perchè se il host non viene trovato lui si appoggia sempre in qualche modo al default.
        'Ora posso mettergli anche )local) perchè se la connection passata non va lui va al default
        mConnStr = iConnectionString
        ' Until an archive is chosen, the per-archive string equals the base one.
        mMyConnStr = iConnectionString
        mListaPagine = iListaPagine
        mIngressi = iIngressi
        mUtente = iUtente

        'Copio le connection string in maniera da non averle scoperte in giro
        mConnStrConf = iConnStrConf

        mDataSource = iDataSource

    End Sub

#End Region

#Region " Eventi "

    Private Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEsporta.Click
        RaiseEvent UserActive()

        ' mTipoEx is read by EsportaDati, so it must be set before the call.
        mTipoEx = TIPO_ESPORTA.TE_VIS
        EsportaDati()

    End Sub

    ''' <summary>
    ''' The cbExp index maps to the format in the designer order Excel, Word, PDF, RTF. Reordering
    ''' the items changes which format is produced. Load sets index 0, so one case always matches.
    ''' </summary>
    Private Sub EsportaDati()
        Dim myTipoEx As cEsporta.TIPO_ESPORTA

        Select Case cbExp.SelectedIndex
            Case 0
                myTipoEx = cEsporta.TIPO_ESPORTA.EXCEL
            Case 1
                myTipoEx = cEsporta.TIPO_ESPORTA.WORD
            Case 2
                myTipoEx = cEsporta.TIPO_ESPORTA.PDF
            Case 3
                myTipoEx = cEsporta.TIPO_ESPORTA.RTF
        End Select

        ' mUtente must not be Nothing here. On success the directory actually used by the chart is
        ' passed to the Export event.
        If MyGraph.EsportaDati(mExportDirectory, mTipoEx, myTipoEx, mUtente.Nome) Then
            RaiseEvent Export(MyGraph.ExportDir)
        Else
            MsgBox(mErrExp & MyGraph.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If


    End Sub

    Private Sub bEsportaTutto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEsportaTutto.Click
        RaiseEvent UserActive()

        mTipoEx = TIPO_ESPORTA.TE_TUTTO
        EsportaDati()

    End Sub

    Private Sub bStampa_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bStampa.Click
        RaiseEvent UserActive()

        ' No page has been loaded yet, so there is nothing to print.
        If mMyPag Is Nothing Then Return

        Me.Cursor = Cursors.WaitCursor
        MyGraph.TitoloStampa = mTitleSt & mMyPag.Descrizione
        MyGraph.Print()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bAnteprima_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bAnteprima.Click
        RaiseEvent UserActive()

        If mMyPag Is Nothing Then Return

        Me.Cursor = Cursors.WaitCursor
        MyGraph.TitoloStampa = mTitleSt & mMyPag.Descrizione
        MyGraph.PrintPreview()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bZoomIn.Click
        RaiseEvent UserActive()

        Me.Cursor = Cursors.WaitCursor
        MyGraph.ZoomIn()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bZoomOut.Click
        RaiseEvent UserActive()

        Me.Cursor = Cursors.WaitCursor
        MyGraph.ZoomOut()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bIndietro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bIndietro.Click
        RaiseEvent UserActive()

        Me.Cursor = Cursors.WaitCursor
        MyGraph.PreviousPage()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bAvanti_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bAvanti.Click
        RaiseEvent UserActive()

        Me.Cursor = Cursors.WaitCursor
        MyGraph.NextPage()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub bIntervallo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bIntervallo.Click
        RaiseEvent UserActive()

        ImpostaIntervallo()

    End Sub

    ''' <summary>
    ''' The dialog is prefilled with the range currently shown. The chart is reloaded only on OK.
    ''' </summary>
    Private Sub ImpostaIntervallo()
        Dim mForm As New fImpostaIntervallo

        mForm.dtpInizio.Value = MyGraph.DataInizio
        mForm.dtpFine.Value = MyGraph.DataFine
        If Not mLang Is Nothing Then
            mForm.UpdateLanguage(mLang)
        End If

        If mForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            MyGraph.VisualizzaIntervallo(mForm.dtpInizio.Value, mForm.dtpFine.Value)
            Me.Cursor = Cursors.Default
        End If
        mForm.Dispose()

    End Sub

    Private Sub bArchivio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bArchivio.Click
        RaiseEvent UserActive()

        ImpostaArchivio()

    End Sub

    Private Sub ImpostaArchivio()
        'Faccio fare all'utente la scelta dell'archivio da visualizzare
        Dim mForm As New fImpostaArchivio
        Dim mInstall As New cInstallDB
        Dim myArch As String

        mInstall.DataSource = mDataSource
        If mInstall.SerHistDB() Then
            mForm.cbArch.Items.Clear()
            ' Always listed first, so the index 0 fallback falls back to it.
            mForm.cbArch.Items.Add("CEAMTF")    'Questo lo mettiamo sempre
            For Each myArch In mInstall.HistoricalDb
                mForm.cbArch.Items.Add(myArch)
            Next
            'Cerco di portare in visualizzazione l'archivio "attuale" ricordandomi della selezione
            'precedente
            If mForm.cbArch.Items.Contains(mArchive) Then
                mForm.cbArch.SelectedItem = mArchive
            Else
                mForm.cbArch.SelectedIndex = 0
            End If
            If Not mLang Is Nothing Then
                mForm.UpdateLanguage(mLang)
            End If

            If mForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                Dim sel As String
                Dim IniDate, FineDate As Date
                Dim DateText, TimeText, FullDateText As String

                sel = mForm.cbArch.SelectedItem.ToString
                mArchive = sel
                ' Always derived from mConnStr, not from the last archive string, so repeated
                ' switches replace the name once from the base string. If the base string does not
                ' contain CEAMTF, it is used unchanged.
                mMyConnStr = mConnStr.Replace("CEAMTF", sel)
                'Ora bisogna visualizzare l'intervallo per oggi
                FineDate = Now
                Try
                    'Mi prendo il formato data corrente
                    DateText = My.Application.Culture.DateTimeFormat.ShortDatePattern
                    TimeText = My.Application.Culture.DateTimeFormat.TimeSeparator
                    ' The day, month and year tokens are reduced to one letter so that each single
                    ' Replace below inserts its two digits once. For example, "dd/MM/yyyy" becomes
                    ' "d/M/yy". The "d" and "M" are then replaced with digits, and finally "yy".
                    DateText = DateText.Replace("dd", "d")
                    DateText = DateText.Replace("MM", "M")
                    DateText = DateText.Replace("yyyy", "yy")
                    ' The archive name must hold two-digit year, month, day, hour, minute and
                    ' second at offsets 7, 9, 11, 13, 15 and 17, so it needs at least 19
                    ' characters. For CEAMTF, Substring throws and the end time remains Now.
                    DateText = DateText.Replace("d", sel.Substring(11, 2))
                    DateText = DateText.Replace("M", sel.Substring(9, 2))
                    DateText = DateText.Replace("yy", sel.Substring(7, 2))
                    'Compondo i pezzi mi salvo la data in formato atteso
                    'e compongo il testo da mostrare in maschera
                    FullDateText = DateText & " " & sel.Substring(13, 2) & TimeText & sel.Substring(15, 2) & TimeText & sel.Substring(17, 2)
                    FineDate = CDate(FullDateText)
                Catch ex As Exception

                End Try
                ' The first view of an archive covers the 24 hours ending at its timestamp, or
                ' ending now.
                IniDate = FineDate.AddDays(-1)

                MyGraph.ConnectionString = mMyConnStr
                MyGraph.VisualizzaIntervallo(IniDate, FineDate)
                'restore dello zoom di default
                DefaultZoom()
                Me.Cursor = Cursors.Default
            End If
        Else
            MsgBox(mErrArch & mInstall.ExMessage, MsgBoxStyle.Critical, mMsgBoxCap)
        End If
        mForm.Dispose()

    End Sub

    Private Sub bScala_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bScala.Click
        RaiseEvent UserActive()

        Impostascala()

    End Sub

    ''' <summary>
    ''' Assigning a Value outside the NumericUpDown Minimum and Maximum throws, so the dialog bounds
    ''' must cover the chart's current scale.
    ''' </summary>
    Private Sub Impostascala()
        'Faccio fare all'utente la scelta delle soglie superiori e inferiori
        Dim mForm As New fImpostaScala

        mForm.nudSup.Value = MyGraph.ScaleTop
        mForm.nudInf.Value = MyGraph.ScaleBottom
        If Not mLang Is Nothing Then
            mForm.UpdateLanguage(mLang)
        End If

        If mForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' CInt rounds any decimal part of the dialog values.
            MyGraph.ScaleTop = CInt(mForm.nudSup.Value)
            MyGraph.ScaleBottom = CInt(mForm.nudInf.Value)
            Me.Cursor = Cursors.WaitCursor
            MyGraph.Visualizza()
            Me.Cursor = Cursors.Default
        End If

    End Sub


    Private Sub cbPagina_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPagina.SelectedIndexChanged
        Dim mChanCount As Integer = 0

#Region " Variabili interne di controllo funzione "

        'Indica se l'ingresso per cui vado a visualizzare le etichette
        'è visibile in quanto appartenente ai gruppi utente
        Dim mApp As Boolean = False
        Dim mTempoCampionamento As Integer
        Dim I As Integer

#End Region

        'Notifica evento UserActive
        RaiseEvent UserActive()

        'Annullo mIn 
        MinCamp = 100000

        'Cerca la pagina, azzera le legende e ricarica la pagina
        mLoad = False
        Dim mMyPagTemp As String = cbPagina.Text
        ' Pages are keyed by their description, which is also the combo text.
        If Not mListaPagine.Tipi.Contains(mMyPagTemp) Then Return

        mMyPag = mListaPagine.Tipi(mMyPagTemp)
        mChanCount = 0
        mMyNumCanali = 0
        'Svuoto la lista degli ingressi
        clbTrend.Items.Clear()

        ' Visible channels are packed from graph index 0 upward. mCbRel records, for each
        ' checklist row, which page slot it came from. Channels fill rows 0 to mMyNumCanali-1, and
        ' alarms follow.
        For mCanale As Integer = 0 To 2

            'Inizializza il canale correntemente analizzato
            Canale(mCanale) = Nothing
            'Pulisco l'array delle etichette
            MyGraph.Etichette(mCanale) = New cListaLabel()
            ' A slot whose ID equals mNessuno is empty and gets no row.
            If mMyPag.IDIngresso(mCanale) <> mNessuno Then
                mApp = False

                If mIngressi.Tipi.Contains(mMyPag.IDIngresso(mCanale)) Then
                    Dim mIngresso As cMainIngresso = mIngressi.Tipi(mMyPag.IDIngresso(mCanale))
                    'Controllo se posso visualizzare il canale (appartenenza ai gruppi)

                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(mIngresso.Gruppi) Then
                            mApp = True
                        Else
                            mApp = False
                        End If
                    Else
                        mApp = True
                    End If

                    'Aggiungo l'ingresso alla legenda se posso visualizzarlo
                    If mApp Then

                        With Canale(mCanale)
                            .Nome = mMyPag.IDIngresso(mCanale)
                            .MyPen = mMyPag.Colore(mCanale)
                            .Descrizione = mIngresso.Descrizione
                        End With

                        'Controllo se posso mantenere il campo limit
                        mTempoCampionamento = mIngresso.TempoCampionamento
                        ' Only channels found in mIngressi and visible to the user contribute to
                        ' MinCamp.
                        If mTempoCampionamento < MinCamp Then
                            MinCamp = mTempoCampionamento
                        End If

                        'Inizializza il canale correntemente analizzato
                        mCbRel(mChanCount) = mCanale
                        mChanCount += 1
                        MyGraph.Canali(mChanCount - 1) = Canale(mCanale)
                        MyGraph.Etichette(mChanCount - 1) = mIngresso.ListaEtichette
                        clbTrend.Items.Add(mMyPag.IDIngresso(mCanale), True)
                    End If

                Else
                    'Non posso fare i controlli per accorgermi se appartiene ad altri gruppi!!!
                    'Quindi gli faccio vedere comunque
                    'Nel caso comunque stamperà solo il nome e se non so neanche a 
                    'che trend appartiene mi tengo il valore.
                    With Canale(mCanale)
                        .Nome = mMyPag.IDIngresso(mCanale)
                        .MyPen = mMyPag.Colore(mCanale)
                    End With

                    'Inizializza il canale correntemente analizzato
                    mCbRel(mChanCount) = mCanale
                    mChanCount += 1
                    MyGraph.Canali(mChanCount - 1) = Canale(mCanale)
                    clbTrend.Items.Add(mMyPag.IDIngresso(mCanale), True)
                End If
            End If
        Next

        MyGraph.NumCanali = mChanCount
        mMyNumCanali = mChanCount

        'Carica gli allarmi
        mChanCount = 0
        For mAllarme As Integer = 0 To 3
            'Inizializza il canale correntemente analizzato
            Allarme(mAllarme) = Nothing
            ' AllarmeIndex is 1-based, and 0 means no threshold. The -1 below converts it to the
            ' index into Allarme and SetPoint.
            If mMyPag.AllarmeIng(mAllarme) <> mNessuno And _
                mMyPag.AllarmeIndex(mAllarme) > 0 Then
                mApp = False

                If mIngressi.Tipi.Contains(mMyPag.AllarmeIng(mAllarme)) Then
                    Dim mIngresso As cMainIngresso = mIngressi.Tipi(mMyPag.AllarmeIng(mAllarme))
                    'Controllo se posso visualizzare il canale (appartenenza ai gruppi)
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(mIngresso.Gruppi) Then
                            mApp = True
                        Else
                            mApp = False
                        End If
                    Else
                        mApp = True
                    End If

                    If mApp Then
                        'Recupero i dati dell'ingresso dalla lista degli ingressi
                        If mIngressiAll.Tipi.Contains(mMyPag.AllarmeIng(mAllarme)) Then
                            Dim mIngAll As cIngresso = mIngressiAll.Tipi(mMyPag.AllarmeIng(mAllarme))

                            ' NONE and Errore_Com (no set point) thresholds get neither a line nor a checklist
                            ' row.
                            If mIngAll.Allarme(mMyPag.AllarmeIndex(mAllarme) - 1) <> cIngresso.TIPO_ALLARME.NONE And _
                                mIngAll.Allarme(mMyPag.AllarmeIndex(mAllarme) - 1) <> cIngresso.TIPO_ALLARME.Errore_Com Then
                                'Posso visualizzare l'allarme e la descrizione la prendo tra quella inserita in configurazione 
                                'e il valore preso dalla configurazione stessa
                                With Allarme(mAllarme)
                                    .Valore = mIngAll.SetPoint(mMyPag.AllarmeIndex(mAllarme) - 1)
                                    Dim mMystr As String = ConfigurazioneCanali.StringaTipoAllarme(mIngAll.Allarme(mMyPag.AllarmeIndex(mAllarme) - 1)) & _
                                            " " & .Valore & " " & mMyPag.AllarmeIng(mAllarme)
                                    .Nome = mMystr
                                    .MyPen = mMyPag.AllarmeColore(mAllarme)
                                    .Descrizione = mMystr
                                End With
                                'Inizializza il canale correntemente analizzato
                                mCbRel(mMyNumCanali + mChanCount) = mAllarme
                                mChanCount += 1
                                MyGraph.Allarmi(mChanCount - 1) = Allarme(mAllarme)
                                clbTrend.Items.Add(Allarme(mAllarme).Descrizione, True)
                            End If

                        End If
                    End If
                End If
            End If
        Next

        MyGraph.NumAllarmi = mChanCount

        If clbTrend.Items.Count > 0 Then
            ' \ binds tighter than -. For example, 970 px over 5 rows gives 194 - 2 = 192 per
            ' column. A negative or zero result, from a very narrow list, keeps the previous
            ' width.
            Dim mWidth As Integer = clbTrend.Width \ clbTrend.Items.Count - 2
            If mWidth > 0 Then clbTrend.ColumnWidth = mWidth
        End If

        'Vado a visualizzare i limiti dello zoom
        MyGraph.ScaleTop = CInt(mMyPag.LimiteAlto)
        MyGraph.ScaleBottom = CInt(mMyPag.LimiteBasso)
        ' The time zoom is computed only on the first page shown. Later page changes keep the
        ' user's zoom.
        If mPrimo Then
            If mMyPag.Zoom > 0 Then
                MyGraph.ScaleFactor = mMyPag.Zoom
            Else
                Dim myRif As Integer = 1
                For I = 1 To 16
                    ' Scans the table from index 15 down to 0 and picks the highest index whose
                    ' value does not exceed MinCamp \ 5, with ScaleFactor being that index + 1. If
                    ' no entry qualifies, it stays 1. With no visible channel, MinCamp \ 5 is
                    ' 20000.
                    If MinCamp \ 5 >= cGraphClass.mRappSecPix(16 - I) Then
                        myRif = 16 - I + 1

                        Exit For
                    End If
                Next
                MyGraph.ScaleFactor = myRif
            End If
            mPrimo = False
        End If

        'Cambio il nome della form
        Me.Text = mStorico & mMyPag.Descrizione
        'Visualizza il contenuto della pagina
        MyGraph.Visualizza()

        mLoad = True

    End Sub

    ''' <summary>
    ''' Rebuilds every visible series from the checklist, packing checked channels and alarms into
    ''' graph indexes from 0, then redraws.
    ''' </summary>
    Private Sub CambiaVis(ByVal e As System.Windows.Forms.ItemCheckEventArgs)

        Dim mChanCount As Integer = 0
        Dim mAllCount As Integer = 0

        'Modifica la visibilità del canale alla variazione del checkbox
        'Nel caso Viene modificato prima l'array interno e poi le modifiche sul 
        'grafico.
        'Al caricamento della pagina succede quasi lo stesso al caricamento
        'dell'array.

        If mMyPag Is Nothing Then Return
        If mLoad Then

            ' Labels are re-added only for the channels that stay visible, at their new packed
            ' index.
            For I As Integer = 0 To 2
                MyGraph.Etichette(I) = New cListaLabel()
            Next

            For J As Integer = 0 To clbTrend.Items.Count - 1
                ' ItemCheck is raised before the item's state changes. For the clicked row the new
                ' state comes from e.NewValue, and for the other rows from GetItemChecked.
                If e.Index = J Then
                    ' Rows below mMyNumCanali are channels. The rest are alarms, and mCbRel(J)
                    ' gives their page slot.
                    If J < mMyNumCanali Then
                        'Modifica lo stato di attivazione/disattivazione del canale

                        'Pulisco il canale
                        Canale(mChanCount) = Nothing
                        If mMyPag.IDIngresso(mCbRel(J)) <> mNessuno Then
                            If e.NewValue = CheckState.Checked Then
                                With Canale(mChanCount)
                                    .Nome = mMyPag.IDIngresso(mCbRel(J))
                                    .MyPen = cGraphClass.PenToInt(mMyPag.IntToPen(mMyPag.Colore(mCbRel(J))))

                                    If mIngressi.Tipi.Contains(.Nome) Then
                                        Dim mIngresso As cMainIngresso = mIngressi.Tipi(.Nome)
                                        .Descrizione = mIngresso.Descrizione
                                        MyGraph.Etichette(mChanCount) = mIngresso.ListaEtichette
                                    End If
                                End With

                                mChanCount += 1

                                MyGraph.Canali(mChanCount - 1) = Canale(mChanCount - 1)
                            End If
                        End If
                    Else
                        'Pulisco l'allarme
                        Allarme(mAllCount) = Nothing
                        If mMyPag.AllarmeIng(mCbRel(J)) <> mNessuno Then
                            If e.NewValue = CheckState.Checked Then

                                If mIngressiAll.Tipi.Contains(mMyPag.AllarmeIng(mCbRel(J))) Then
                                    'Recupero i dati dell'ingresso dalla lista degli ingressi
                                    Dim mIngAll As cIngresso = mIngressiAll.Tipi(mMyPag.AllarmeIng(mCbRel(J)))

                                    If mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1) <> cIngresso.TIPO_ALLARME.NONE And _
                                        mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1) <> cIngresso.TIPO_ALLARME.Errore_Com Then
                                        'Posso visualizzare l'allarme e la descrizione la prendo tra quella inserita in configurazione 
                                        'e il valore preso dalla configurazione stessa
                                        With Allarme(mAllCount)
                                            .Valore = mIngAll.SetPoint(mMyPag.AllarmeIndex(mCbRel(J)) - 1)
                                            Dim mMystr As String = ConfigurazioneCanali.StringaTipoAllarme(mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1)) & _
                                                    " " & .Valore & " " & mMyPag.AllarmeIng(mCbRel(J))
                                            .Nome = mMystr
                                            .MyPen = mMyPag.AllarmeColore(mCbRel(J))
                                            .Descrizione = mMystr
                                        End With
                                    End If

                                End If

                                ' Rows exist only for alarms that passed these same checks when
                                ' the page was loaded.
                                mAllCount += 1

                                MyGraph.Allarmi(mAllCount - 1) = Allarme(mAllCount - 1)

                            End If
                        End If
                    End If
                Else
                    If J < mMyNumCanali Then
                        'Pulisco il canale
                        Canale(mChanCount) = Nothing
                        If mMyPag.IDIngresso(mCbRel(J)) <> mNessuno Then
                            If clbTrend.GetItemChecked(J) Then
                                With Canale(mChanCount)
                                    .Nome = mMyPag.IDIngresso(mCbRel(J))
                                    .MyPen = cGraphClass.PenToInt(mMyPag.IntToPen(mMyPag.Colore(mCbRel(J))))

                                    If mIngressi.Tipi.Contains(.Nome) Then
                                        Dim mIngresso As cMainIngresso = mIngressi.Tipi(.Nome)
                                        .Descrizione = mIngresso.Descrizione
                                        MyGraph.Etichette(mChanCount) = mIngresso.ListaEtichette
                                    End If
                                End With

                                mChanCount += 1
                                MyGraph.Canali(mChanCount - 1) = Canale(mChanCount - 1)

                            End If
                        End If
                    Else
                        'Pulisco l'allarme
                        Allarme(mAllCount) = Nothing
                        If mMyPag.AllarmeIng(mCbRel(J)) <> mNessuno Then
                            If clbTrend.GetItemChecked(J) Then

                                If mIngressiAll.Tipi.Contains(mMyPag.AllarmeIng(mCbRel(J))) Then
                                    'Recupero i dati dell'ingresso dalla lista degli ingressi
                                    Dim mIngAll As cIngresso = mIngressiAll.Tipi(mMyPag.AllarmeIng(mCbRel(J)))

                                    If mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1) <> cIngresso.TIPO_ALLARME.NONE And _
                                        mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1) <> cIngresso.TIPO_ALLARME.Errore_Com Then
                                        'Posso visualizzare l'allarme e la descrizione la prendo tra quella inserita in configurazione 
                                        'e il valore preso dalla configurazione stessa
                                        With Allarme(mAllCount)
                                            .Valore = mIngAll.SetPoint(mMyPag.AllarmeIndex(mCbRel(J)) - 1)
                                            Dim mMystr As String = ConfigurazioneCanali.StringaTipoAllarme(mIngAll.Allarme(mMyPag.AllarmeIndex(mCbRel(J)) - 1)) & _
                                                    " " & .Valore & " " & mMyPag.AllarmeIng(mCbRel(J))
                                            .Nome = mMystr
                                            .MyPen = mMyPag.AllarmeColore(mCbRel(J))
                                            .Descrizione = mMystr
                                        End With
                                    End If

                                End If

                                mAllCount += 1
                                MyGraph.Allarmi(mAllCount - 1) = Allarme(mAllCount - 1)
                            End If
                        End If
                    End If
                End If
            Next

            MyGraph.NumCanali = mChanCount
            MyGraph.NumAllarmi = mAllCount
            'Visualizza il contenuto della pagina
            MyGraph.Visualizza()

        End If

    End Sub

    Private Sub clbTrend_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbTrend.ItemCheck
        RaiseEvent UserActive()

        CambiaVis(e)

    End Sub

    'Visualizza una pagina dello storico dall'esterno
    Public Sub VisualizzaPagina(ByVal Pag As String)
        ' Items hold page descriptions, so pages hidden by group filtering are ignored.
        ' Reselecting the current page does not fire SelectedIndexChanged, so nothing is reloaded.
        If cbPagina.Items.Contains(Pag) Then
            cbPagina.SelectedItem = Pag
        End If
    End Sub

    Private Sub MyGraph_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyGraph.MouseClick
        RaiseEvent UserActive()

    End Sub

    Private Sub MyGraph_MyClick() Handles MyGraph.MyClick
        RaiseEvent UserActive()

    End Sub

    Private Sub bZoomDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bZoomDefault.Click
        RaiseEvent UserActive()

        DefaultZoom()

    End Sub

    ''' <summary>
    ''' Same computation as the first page load, using MinCamp from the last page change, followed
    ''' by a redraw.
    ''' </summary>
    Private Sub DefaultZoom()
        If mMyPag Is Nothing Then Return

        If mMyPag.Zoom > 0 Then
            MyGraph.ScaleFactor = mMyPag.Zoom
        Else
            Dim myRif As Integer = 1
            For I As Integer = 1 To 16
                If MinCamp \ 5 >= cGraphClass.mRappSecPix(16 - I) Then
                    myRif = 16 - I + 1

                    Exit For
                End If
            Next
            MyGraph.ScaleFactor = myRif
        End If

        'Visualizza il contenuto della pagina
        MyGraph.Visualizza()

    End Sub

    Private Sub fStoricoAna_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If clbTrend.Items.Count > 0 Then
            Dim mWidth As Integer = clbTrend.Width \ clbTrend.Items.Count - 2
            If mWidth > 0 Then clbTrend.ColumnWidth = mWidth
        End If

    End Sub

    Private Sub cbSfondo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSfondo.SelectedIndexChanged
        ' Also skips the SelectedIndex set during Load, before any page exists.
        If Not mLoad Then Return    'Ridondante ma lascio

        'Cambio il colore del fondo del grafico
        If cbSfondo.Text = NeroStr Then
            MyGraph.MyBackColor = Color.Black
        Else
            MyGraph.MyBackColor = Color.White
        End If
        'Visualizzo
        MyGraph.Visualizza()
    End Sub

#End Region


#Region " Language "

    'Variabile con riferimento al linguaggio corrente
    Private mLang As cLanguage

    Private mErrExp As String = "Errore nell'esportazione dei dati. "
    Private mMsgBoxCap As String = "Attenzione"

    Private mTitleSt As String = "Ralravik Telecontrollo - Pagina "
    ''' <summary>
    ''' Page slots whose ID equals this string are treated as empty.
    ''' </summary>
    Private mNessuno As String = "Nessuno"

    Private mStorico As String = "Storico Ingressi: Pagina "
    Private BiancoStr As String = "Bianco"
    Private NeroStr As String = "Nero"

    Private mErrArch As String = "Errore nella lettura degli archivi: "

    ''' <summary>
    ''' Call before the form loads. Load fills cbSfondo from BiancoStr and NeroStr, and later
    ''' changes do not update those items.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        'Registro la variabile locale
        mLang = Lang

        MyGraph.UpdateLanguage(Lang)

        'Aggiorno la maschera
        If Lang.SetSection("fStoricoAna") Then
            mErrExp = Lang.CercaVoce("ErrExp", mErrExp)
            mTitleSt = Lang.CercaVoce("TitleSt", mTitleSt)
            mStorico = Lang.CercaVoce("Storico", mStorico)
            BiancoStr = Lang.CercaVoce("Bianco", BiancoStr)
            NeroStr = Lang.CercaVoce("Nero", NeroStr)
            mErrArch = Lang.CercaVoce("ErrArch", mErrArch)

            Me.Text = Lang.CercaVoce("Title", Me.Text)

            Me.ToolStripLabel1.Text = Lang.CercaVoce("label1", Me.ToolStripLabel1.Text)
            Me.bEsporta.ToolTipText = Lang.CercaVoce("bEsporta", Me.bEsporta.Text)
            Me.bEsportaTutto.ToolTipText = Lang.CercaVoce("bEsportaTutto", Me.bEsportaTutto.Text)
            Me.bStampa.ToolTipText = Lang.CercaVoce("bStampa", Me.bStampa.Text)
            Me.bAnteprima.ToolTipText = Lang.CercaVoce("bAnteprima", Me.bAnteprima.Text)
            Me.bZoomIn.ToolTipText = Lang.CercaVoce("bZoomIn", Me.bZoomIn.Text)
            Me.bZoomOut.ToolTipText = Lang.CercaVoce("bZoomOut", Me.bZoomOut.Text)
            Me.bZoomDefault.ToolTipText = Lang.CercaVoce("bZoomDefault", Me.bZoomDefault.Text)
            Me.bIndietro.ToolTipText = Lang.CercaVoce("bIndietro", Me.bIndietro.Text)
            Me.bAvanti.ToolTipText = Lang.CercaVoce("bAvanti", Me.bAvanti.Text)
            Me.bIntervallo.ToolTipText = Lang.CercaVoce("bIntervallo", Me.bIntervallo.Text)
            Me.bScala.ToolTipText = Lang.CercaVoce("bScala", Me.bScala.Text)
            Me.lSfondo.Text = Lang.CercaVoce("Sfondo", Me.lSfondo.Text)
            Me.bArchivio.ToolTipText = Lang.CercaVoce("Archivio", Me.bArchivio.ToolTipText)
        End If

        'Aggiorno eventuali stringhe generiche (non dipendenti direttamente dalla Form
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            ' Translating this changes which page slots count as empty, so it must match the value
            ' stored in the page configuration.
            mNessuno = Lang.CercaVoce("Nessuno", mNessuno)
        End If
    End Sub

#End Region


End Class
