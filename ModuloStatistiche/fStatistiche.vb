' Windows Forms screen that computes summary statistics and a value distribution for one
' measurement input over a time range, then shows, prints or exports them. CaricaDati fills the
' input list, filtered by the user's groups when groups are enabled. The toolbar dialogs set the
' range, the histogram bins and the archive database, storing them in fields that Calcola reads
' later. Calcola runs one aggregate SQL query plus one count query per bin, writing the results
' into the value labels and the histogram control. Printing uses the histogram as last drawn,
' while export rebuilds a report from the label texts, so both reflect the most recent Calcola.
Imports System.Data.SqlClient
Imports ConfigurazioneCanali
Imports GestioneUtenti
Imports ClassiBase
Imports Istogramma
Imports ConfigurazioneDB
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Implements ILanguage so the host can push translated captions through UpdateLanguage; the last
''' language object is kept in mLang and passed to each dialog the form opens.
''' </summary>
Public Class fStatistiche
    Implements ILanguage
#Region " VARIABILI"
    Private mMsgBoxCap As String = "Ralravik Telecontrollo"
    Private mErrIngr As String = "Errore nel caricamento della lista degli ingressi. "
    Private mErrGr As String = "Errore nel caricamento della lista dei gruppi. "
    Private mErrArch As String = "Errore nella lettura degli archivi: "
    ''' <summary>
    ''' Connection to the configuration database; it is handed on to the input and group lists.
    ''' </summary>
    Private mConnectionString As String
    Private mConnectionStringData As String
    ''' <summary>
    ''' Connection string Calcola actually queries: the ConnectionStringData setter resets it to the
    ''' live data database, and ImpostaArchivio swaps in an archive database name.
    ''' </summary>
    Private mConnStr As String
    Private mUtente As New cUtente
    Private mListaIngressi As New cListaIngressi
    Private mListaGruppi As New cListaGruppi
    ''' <summary>
    ''' Short date pattern with a two-digit year, used in the subtitle and report dates; the time
    ''' part is appended where it is used.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mExMessage As String
    Private mLoad As Boolean = False
    Private mExportDir As String
    Private mDataSource As String
    ''' <summary>
    ''' Currently chosen archive, used to preselect it in the archive dialog; the same text is the
    ''' database name replaced inside ConnectionStringData.
    ''' </summary>
    Private mArchive As String = "CEAMTF"
    ''' <summary>
    ''' The default range is the 24 hours before the form was created.
    ''' </summary>
    Private mInizio As Date = Now.AddDays(-1)
    Private mFine As Date = Now
    ''' <summary>
    ''' Histogram settings: bins start at mMinDistr, there are mNumInt of them, each mAmpInt wide;
    ''' the defaults give ten bins of width 10 from -50 to 50.
    ''' </summary>
    Private mMinDistr As Single = -50
    Private mMaxDistr As Single = 50
    Private mNumInt As Integer = 10
    Private mAmpInt As Single = 10
    Private mExpData As List(Of cStatRepStr)
    ''' <summary>
    ''' Captions are wrapped in single quotes because Esporta writes them as report formula text,
    ''' where a quoted value is a string literal.
    ''' </summary>
    Private mNumCampioniStr As String = "'Numero Campioni'"
    Private mMinimoStr As String = "'Minimo'"
    Private mMassimoStr As String = "'Massimo'"
    Private mMediaStr As String = "'Media'"
    Private mDevStdStr As String = "'Deviazione Standard'"
    Private mVarianzaStr As String = "'Varianza'"
    Private mStatisticheStr As String = "Statistiche"
    ''' <summary>
    ''' Placeholders: {0} input name, {1} start of range, {2} end of range.
    ''' </summary>
    Private mSottotitolo As String = "Ingresso {0}, dal {1} al {2}"
    Private mExpDataInt As List(Of cStatRep)
    Private mUserRep As String = "UTENTE: "
#End Region

#Region " EVENTI"
    ''' <summary>
    ''' Raised at the start of every click and selection-change handler on the form, including the
    ''' selection changes CaricaDati itself triggers.
    ''' </summary>
    Public Event UserActive()
    ''' <summary>
    ''' Raised only after a successful export, with the directory the user saved into.
    ''' </summary>
    Public Event Export(ByVal ExpDir As String)
#End Region

#Region " PROPRIETA'"
    Public Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal value As String)
            mConnectionString = value
            ' Setting the configuration connection also updates both lists; CaricaDati assigns it
            ' again before loading anyway.
            mListaIngressi.ConnectionString = mConnectionString
            mListaGruppi.ConnectionString = mConnectionString
        End Set
    End Property
    Public Property ConnectionStringData() As String
        Get
            Return mConnectionStringData
        End Get
        Set(ByVal value As String)
            mConnectionStringData = value
            ' Assigning the data connection also drops any archive chosen earlier, so Calcola
            ' points back at this database.
            mConnStr = value
        End Set
    End Property
    Public Property DataSource() As String
        Get
            Return mDataSource
        End Get
        Set(ByVal value As String)
            mDataSource = value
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
    Public Property ExportDir() As String
        Get
            Return mExportDir
        End Get
        Set(ByVal value As String)
            mExportDir = value
        End Set
    End Property
#End Region

#Region " LOAD"
    Private Sub fStatistiche_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CaricaDati()
    End Sub
#End Region

#Region " CARICA DATI"
    ''' <summary>
    ''' Clears the value labels, loads groups and then inputs, and refills the input combo; called
    ''' on form load and callable by the host to reload.
    ''' </summary>
    Public Sub CaricaDati()
        lMinVal.Text = ""
        lMaxVal.Text = ""
        lMediaVal.Text = ""
        lCampVal.Text = ""
        lDevVal.Text = ""
        lVarVal.Text = ""

        ' Index 0 maps to EXCEL in tsbEsporta_Click, so export defaults to a spreadsheet; this
        ' assignment also raises cbExp_SelectedIndexChanged.
        cbExp.SelectedIndex = 0

        mListaGruppi.ConnectionString = mConnectionString
        ' A failed group load stops here and leaves the combo untouched; a failed input load below
        ' only warns and still fills the combo from whatever the list holds.
        If Not mListaGruppi.CaricaDati() Then
            MsgBox(mErrGr & mListaGruppi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If

        mListaIngressi.ConnectionString = mConnectionString

        If Not mListaIngressi.CaricaDati() Then
            MsgBox(mErrIngr & mListaIngressi.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        cbIngressi.Items.Clear()

        Dim tIng As cMainIngresso
        For Each tIng In mListaIngressi.Tipi.Values
            ' With groups enabled, only inputs whose groups the user belongs to are offered. The
            ' ID added here is later used both as the SQL IDCanale and as the key into Tipi.
            If mListaGruppi.AbilitaGruppi Then
                If mUtente.AppartieneForza(tIng.Gruppi) Then
                    cbIngressi.Items.Add(tIng.ID)
                End If
            Else
                cbIngressi.Items.Add(tIng.ID)
            End If
        Next

        ' Preselecting the first input lets Calcola, print and export run at once; with no inputs
        ' those handlers exit early.
        If cbIngressi.Items.Count > 0 Then cbIngressi.SelectedIndex = 0

        mLoad = True

    End Sub
#End Region

#Region " CALCOLA"
    ''' <summary>
    ''' Opens mConnStr, reads the aggregate statistics into the labels, counts samples per bin into
    ''' the histogram and redraws it; any failure stores the message in mExMessage and returns
    ''' False, with the Using block closing the connection.
    ''' </summary>
    Private Function Calcola() As Boolean
        Dim tRet As Boolean = True
        Using tCn As New SqlConnection(mConnStr)
            Try
                tCn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
            'Leggo I Valori Statistici
            Try
                Dim tDad As SqlDataAdapter
                Dim tDs As New DataSet
                Dim tCmdTxt As String

                ' Each sample's time is the block start plus (IndiceBlocco-1) sampling periods in
                ' seconds, e.g. index 4 with a period of 10 gives start + 30 s; both range bounds
                ' are inclusive.
                tCmdTxt = "select Count=count(*), Media=Avg(Valore), Minimo=Min(Valore), Massimo=Max(Valore), DevSt=stdev(Valore), Var=var(Valore) from misure inner join Blocchi on misure.numblocco=blocchi.numblocco and IDCanale=@IDCanale"
                'Imposto Intervallo
                Dim tInizio As String = mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                ' In .NET format strings ':' stands for the culture's time separator, so the
                ' Replace restores colons for cultures that use '.'; the bounds reach SQL Server
                ' as strings and are converted there.
                Dim tFine As String = mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                Dim tCmd As String = " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>=@Inizio and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<=@Fine "
                tCmdTxt &= tCmd

                tDad = New SqlDataAdapter(tCmdTxt, tCn)
                tDad.SelectCommand.Parameters.AddWithValue("@IDCanale", cbIngressi.SelectedItem.ToString)
                tDad.SelectCommand.Parameters.AddWithValue("@Inizio", tInizio)
                tDad.SelectCommand.Parameters.AddWithValue("@Fine", tFine)
                tDad.Fill(tDs, "Statistiche")

                Dim nVal As Long = 0
                'Se La Select Dà un Risultato Passo al controllo Succ
                Dim tRow As DataRow

                ' An aggregate without GROUP BY returns one row even when nothing matches: Count
                ' is 0 and the other columns are NULL, which blanks their labels; Exit For reads
                ' only that row.
                For Each tRow In tDs.Tables("Statistiche").Rows
                    Dim tIng As cMainIngresso
                    tIng = mListaIngressi.Tipi(cbIngressi.SelectedItem.ToString)
                    If IsDBNull(tRow("Massimo")) Then
                        lMaxVal.Text = ""
                    Else
                        lMaxVal.Text = tRow("Massimo").ToString.Trim & " " & tIng.UM
                    End If

                    If IsDBNull(tRow("Minimo")) Then
                        lMinVal.Text = ""
                    Else
                        lMinVal.Text = tRow("Minimo").ToString.Trim & " " & tIng.UM
                    End If

                    ' nVal is the total sample count used below as the percentage denominator and
                    ' as the gate for building bins.
                    nVal = CType(tRow("Count"), Long)
                    lCampVal.Text = nVal.ToString

                    If IsDBNull(tRow("Media")) Then
                        lMediaVal.Text = ""
                    Else
                        lMediaVal.Text = FormatNumber(CType(tRow("Media"), Double), tIng.Decimali) & " " & tIng.UM
                    End If

                    If IsDBNull(tRow("DevSt")) Then
                        lDevVal.Text = ""
                    Else
                        lDevVal.Text = FormatNumber(CType(tRow("DevSt"), Double), tIng.Decimali) & " " & tIng.UM
                    End If

                    If IsDBNull(tRow("Var")) Then
                        lVarVal.Text = ""
                    Else
                        ' Variance is shown without the unit, unlike the other values.
                        lVarVal.Text = FormatNumber(CType(tRow("Var"), Double), tIng.Decimali)
                    End If
                    Exit For
                Next

                'Ciclo Di Calcolo dei Valori Della Distribuzione
                Dim nMax As Single = -10000
                ' Bars are cleared first, so with no samples the control is redrawn empty.
                MyIstCtl.BarList.Clear()
                If nVal > 0 Then
                    Dim NumInt As Integer
                    Dim Max As Single
                    Dim Min As Single
                    Dim Amp As Single

                    ' Bin i covers Min+i*Amp to Min+(i+1)*Amp; with the defaults (-50, width 10,
                    ' 10 bins) the bins run from -50..-40 up to 40..50.
                    NumInt = mNumInt
                    Max = mMaxDistr
                    Min = mMinDistr
                    Amp = mAmpInt

                    If NumInt > 0 Then

                        For i As Integer = 0 To NumInt - 1
                            Dim zDs As New DataSet

                            Dim zCmdTxt As String = "select Count=count(*) from misure inner join Blocchi on misure.numblocco=blocchi.numblocco and IDCanale=@IDCanale"
                            'Imposto Intervallo
                            Dim zInizio As String = mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                            Dim zFine As String = mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                            Dim zCmd As String = " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>=@Inizio and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<=@Fine "
                            zCmdTxt &= zCmd

                            ' Every bin but the last excludes its upper edge, so a value on a
                            ' shared edge counts once; the last bin includes it, so a value equal
                            ' to the top edge (50 with the defaults) is counted. Values outside
                            ' all bins are not counted, so bars need not sum to 100%.
                            If i < NumInt - 1 Then
                                zCmdTxt &= " and Valore>=@Da and Valore<@A"
                            Else
                                zCmdTxt &= " and Valore>=@Da and Valore<=@A"
                            End If

                            Dim nVal2 As Long = 0
                            Dim zDad As New SqlDataAdapter(zCmdTxt, tCn)
                            zDad.SelectCommand.Parameters.AddWithValue("@IDCanale", cbIngressi.SelectedItem.ToString)
                            zDad.SelectCommand.Parameters.AddWithValue("@Inizio", zInizio)
                            zDad.SelectCommand.Parameters.AddWithValue("@Fine", zFine)
                            ' Single.ToString follows the current culture; replacing ',' with '.'
                            ' sends -2,5 as -2.5 so SQL Server can convert it for the comparison
                            ' with Valore.
                            zDad.SelectCommand.Parameters.AddWithValue("@Da", (Min + (i * Amp)).ToString.Replace(",", "."))
                            zDad.SelectCommand.Parameters.AddWithValue("@A", (Min + ((i + 1) * Amp)).ToString.Replace(",", "."))
                            zDad.Fill(zDs, "Distribuzione")

                            Dim zRow As DataRow

                            For Each zRow In zDs.Tables("Distribuzione").Rows
                                nVal2 = CType(zRow("Count"), Long)
                                Exit For
                            Next

                            Dim tIstEl As New cIstoElement
                            ' Bar height is the bin's share of all samples in percent: 25 of 200
                            ' samples gives 12.5, captioned "12.5%".
                            tIstEl.BarValue = (nVal2 * 100) / nVal
                            tIstEl.CapSup = FormatNumber(CType((nVal2 * 100) / nVal, Single), 1) & "%"
                            ' Tracks the tallest bar so the control can scale to it.
                            If nMax < tIstEl.BarValue Then nMax = tIstEl.BarValue
                            ' Lower caption shows both bin edges rounded to one decimal, e.g.
                            ' "-50|-40".
                            tIstEl.CapInf = CDbl(FormatNumber(CType(Min + (i * Amp), Single), 1)).ToString & "|" & CDbl(FormatNumber(CType(Min + ((i + 1) * Amp), Single), 1)).ToString
                            MyIstCtl.BarList.Add(tIstEl)

                        Next

                    End If
                End If
                ' With no samples or all bins empty, MaxValue falls back to 1, keeping the scale
                ' positive.
                If nMax > 0 Then
                    MyIstCtl.MaxValue = nMax
                Else
                    MyIstCtl.MaxValue = 1
                End If

                MyIstCtl.Title1 = "Ralravik Telecontrollo - " & mStatisticheStr
                ' The subtitle names the input and the range in the short date format, so
                ' printouts identify what was calculated.
                MyIstCtl.Title2 = String.Format(mSottotitolo, cbIngressi.SelectedItem.ToString, mInizio.ToString(mDateFormat & " HH:mm:ss"), mFine.ToString(mDateFormat & " HH:mm:ss"))
                MyIstCtl.Disegna()

            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try
        End Using
        Return tRet
    End Function
#End Region

#Region " IMPOSTA ARCHIVIO"
    ''' <summary>
    ''' Lists the live database plus each historical database reported by cInstallDB, lets the user
    ''' pick one, and on OK points mConnStr at it and derives the time range from its name.
    ''' </summary>
    Private Sub ImpostaArchivio()
        Dim mFrm As New fImpostaArchivio
        Dim mInstall As New cInstallDB
        mInstall.DataSource = mDataSource
        ' If the historical list cannot be read, no dialog is shown and the error is displayed
        ' instead.
        If mInstall.SerHistDB() Then
            mFrm.cbArch.Items.Clear()
            mFrm.cbArch.Items.Add("CEAMTF")
            Dim tArch As String
            For Each tArch In mInstall.HistoricalDb
                mFrm.cbArch.Items.Add(tArch)
            Next
            ' The previous choice is preselected while it is still listed, else the live database
            ' at index 0.
            If mFrm.cbArch.Items.Contains(mArchive) Then
                mFrm.cbArch.SelectedItem = mArchive
            Else
                mFrm.cbArch.SelectedIndex = 0
            End If
            If Not (mLang Is Nothing) Then mFrm.UpdateLanguage(mLang)
            ' Cancel leaves the archive, the connection and the time range unchanged.
            If mFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                Dim tNewArch As String = mFrm.cbArch.SelectedItem.ToString
                mArchive = tNewArch
                ' The archive is reached by substituting its name for the live database name
                ' inside the data connection string.
                mConnStr = mConnectionStringData.Replace("CEAMTF", tNewArch)
                Dim nDataArchivio As Date = Now
                Try
                    ' The culture's short date pattern becomes a template: "dd/MM/yyyy" turns into
                    ' "d/M/yy", then each token is replaced by two digits from the name (year at
                    ' 7, month at 9, day at 11; time at 13, 15, 17). Digits hold no letters, so
                    ' later Replace calls cannot hit earlier ones, and the result parses in the
                    ' culture's own order.
                    Dim DateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern
                    Dim sDateTime As String = My.Application.Culture.DateTimeFormat.TimeSeparator
                    DateFormat = DateFormat.Replace("dd", "d")
                    DateFormat = DateFormat.Replace("MM", "M")
                    DateFormat = DateFormat.Replace("yyyy", "yy")
                    DateFormat = DateFormat.Replace("d", tNewArch.Substring(11, 2))
                    DateFormat = DateFormat.Replace("M", tNewArch.Substring(9, 2))
                    DateFormat = DateFormat.Replace("yy", tNewArch.Substring(7, 2))
                    ' For a name too short to hold a timestamp, such as "CEAMTF", Substring
                    ' throws; the empty Catch then leaves nDataArchivio at Now.
                    nDataArchivio = CType(DateFormat & " " & tNewArch.Substring(13, 2) & sDateTime & tNewArch.Substring(15, 2) & sDateTime & tNewArch.Substring(17, 2), Date)
                Catch ex As Exception
                End Try
                ' The time range becomes the 24 hours ending at the archive's timestamp.
                Dim nInizioIntervallo As Date = nDataArchivio.AddDays(-1)
                mFine = nDataArchivio
                mInizio = nInizioIntervallo
                Cursor = Cursors.Default
            End If
        Else
            MsgBox(mErrArch & mInstall.ExMessage, MsgBoxStyle.Critical, mMsgBoxCap)
        End If
        mFrm.Dispose()
    End Sub
#End Region

#Region " CLICK TOOLBARS"
    ''' <summary>
    ''' Exits without a message when there are no inputs, since Calcola needs a selected input;
    ''' errors come back through mExMessage.
    ''' </summary>
    Private Sub tsbCalcola_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCalcola.Click
        RaiseEvent UserActive()

        If cbIngressi.Items.Count <= 0 Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim tRet As Boolean = Calcola()
        Cursor = Cursors.Default
        If Not tRet Then MsgBox(mExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
    End Sub
    Private Sub bArchivio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bArchivio.Click
        RaiseEvent UserActive()
        ImpostaArchivio()
    End Sub
    Private Sub tsbTempo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbTempo.Click
        RaiseEvent UserActive()
        ImpostaIntervallo()
    End Sub
    ''' <summary>
    ''' Only OK copies the pickers' values into mInizio and mFine, which the next Calcola uses.
    ''' </summary>
    Private Sub ImpostaIntervallo()
        Dim mFrm As New fImpostaIntervallo
        mFrm.dtpInizio.Value = mInizio
        mFrm.dtpFine.Value = mFine
        If Not (mLang Is Nothing) Then mFrm.UpdateLanguage(mLang)
        If mFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            mInizio = mFrm.dtpInizio.Value
            mFine = mFrm.dtpFine.Value
        End If
        mFrm.Dispose()
    End Sub
#End Region

#Region " SELECTED INDEX CHANGED"
    Private Sub cbIngressi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIngressi.SelectedIndexChanged
        RaiseEvent UserActive()
    End Sub
#End Region

#Region " STAMPA"
    Private Sub bStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStampa.Click
        RaiseEvent UserActive()
        If cbIngressi.Items.Count <= 0 Then Exit Sub
        ' Prints the histogram as last drawn by Calcola; the control reports failure through its
        ' own ExMessage.
        If Not MyIstCtl.Print Then MsgBox(MyIstCtl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
    End Sub

    Private Sub bAnteprima_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnteprima.Click
        RaiseEvent UserActive()
        If cbIngressi.Items.Count <= 0 Then Exit Sub
        If Not MyIstCtl.PrintPreview Then MsgBox(MyIstCtl.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
    End Sub
#End Region

#Region " IMPOSTA PARAMETRI"
    Private Sub tsbParDistr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbParDistr.Click
        RaiseEvent UserActive()
        ImpostaParametri()
    End Sub

    ''' <summary>
    ''' Decimals follows the selected input; any failure reading it, such as no selection, is
    ''' ignored and the dialog keeps its own default.
    ''' </summary>
    Private Sub ImpostaParametri()
        Dim mFrm As New fImpostaPar

        Try
            If cbIngressi.Items.Count > 0 Then
                Dim tIng As cMainIngresso
                tIng = mListaIngressi.Tipi(cbIngressi.SelectedItem.ToString)
                mFrm.Decimals = tIng.Decimali
            End If
        Catch ex As Exception

        End Try
        ' The dialog starts from the current settings, and OK writes all four back; they take
        ' effect at the next Calcola.
        mFrm.nudMinDistr.Value = New Decimal(mMinDistr)
        mFrm.nudMaxDistr.Value = New Decimal(mMaxDistr)
        mFrm.nudIntDistr.Value = New Decimal(mNumInt)
        mFrm.nudAmpInt.Value = New Decimal(mAmpInt)
        If Not (mLang Is Nothing) Then mFrm.UpdateLanguage(mLang)
        If mFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            mMinDistr = Convert.ToSingle(mFrm.nudMinDistr.Value)
            mMaxDistr = Convert.ToSingle(mFrm.nudMaxDistr.Value)
            mNumInt = Convert.ToInt32(mFrm.nudIntDistr.Value)
            mAmpInt = Convert.ToSingle(mFrm.nudAmpInt.Value)
        End If
    End Sub
#End Region

#Region " ESPORTA"
    ''' <summary>
    ''' Builds a crStatistiche report from the current labels, hands it to cEsporta to save in the
    ''' chosen format, then clears both data lists and disposes the report whatever the outcome;
    ''' returns False when the export fails.
    ''' </summary>
    Private Function Esporta(ByVal InitialDir As String, ByVal tiposalva As cEsporta.TIPO_ESPORTA, ByVal NomeUtente As String) As Boolean
        Dim Result As Boolean = True
        Dim iIsNum As Boolean = False
        ' Only EXCEL uses the numeric record (cStatRep), so the spreadsheet gets numbers. The other
        ' formats get the label text exactly as displayed, with units.
        If tiposalva = cEsporta.TIPO_ESPORTA.EXCEL Then iIsNum = True
        Dim nEsporta As New cEsporta
        Dim crAll As New crStatistiche
        With crAll
            ' The formula fields receive the localized captions in the order count, minimum,
            ' maximum, mean, standard deviation, variance.
            .DataDefinition.FormulaFields("Tempo1").Text = mNumCampioniStr
            .DataDefinition.FormulaFields("Valore1").Text = mMinimoStr
            .DataDefinition.FormulaFields("Tempo2").Text = mMassimoStr
            .DataDefinition.FormulaFields("Valore2").Text = mMediaStr
            .DataDefinition.FormulaFields("Tempo3").Text = mDevStdStr
            .DataDefinition.FormulaFields("Valore3").Text = mVarianzaStr
            Result = PopolaCollection(crAll, NomeUtente, iIsNum)
        End With
        nEsporta.TipoEsporta = tiposalva
        nEsporta.MyReportDocument = crAll
        nEsporta.FileName = mStatisticheStr

        ' On success, the directory the user actually chose becomes the next starting directory
        ' and is announced through Export.
        If nEsporta.EsportaWindows(InitialDir) Then
            mExportDir = nEsporta.ExportDirectory
            RaiseEvent Export(mExportDir)
        Else
            Result = False
            MsgBox(nEsporta.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        mExpData.Clear()
        mExpDataInt.Clear()
        crAll.Close()
        crAll.Dispose()

        Return Result
    End Function
    ''' <summary>
    ''' Takes the text before the first space of a label such as "12.5 bar" and parses it with the
    ''' current culture; empty or unparsable text yields 0.
    ''' </summary>
    Public Function TextToDouble(ByVal str As String) As Double
        Dim dbl As Double = 0
        Try
            If str = "" Then Exit Try
            dbl = CDbl(str.Split(" ".ToCharArray)(0))
        Catch ex As Exception

        End Try
        Return dbl
    End Function
    ''' <summary>
    ''' Fills one record from the labels, either as numbers (iIsInt) or as text, sets the report's
    ''' subtitle, author and title, and binds the report to the matching list.
    ''' </summary>
    Private Function PopolaCollection(ByVal crAll As ReportDocument, ByVal NomeUtente As String, ByVal iIsInt As Boolean) As Boolean
        mExpData = New List(Of cStatRepStr)
        mExpDataInt = New List(Of cStatRep)
        Dim tRec As New cStatRepStr
        Dim tRecInt As New cStatRep
        Dim notEmpty As Boolean = True
        Dim Sottotitolo As String = ""
        If iIsInt Then
            ' The count label carries no unit and is parsed only when present, leaving 0
            ' otherwise.
            If Not lCampVal.Text = "" Then
                tRecInt.NumeroCampioni = CType(lCampVal.Text, Long)
            End If
            tRecInt.Minimo = TextToDouble(lMinVal.Text)
            tRecInt.Massimo = TextToDouble(lMaxVal.Text)
            tRecInt.Media = TextToDouble(lMediaVal.Text)
            tRecInt.DeviazioneStandard = TextToDouble(lDevVal.Text)
            tRecInt.Varianza = TextToDouble(lVarVal.Text)
            mExpDataInt.Add(tRecInt)
            Dim UMstr As String = ""
            Dim TesttoSplit As String = ""
            Try
                ' The unit is the second space-separated word of the minimum label, e.g. "12.5
                ' bar" adds " (bar)" to the subtitle; a blank or unitless label leaves it out.
                TesttoSplit = lMinVal.Text.Split(" ".ToCharArray)(1)
            Catch ex As Exception
            End Try
            If Not TesttoSplit = "" Then UMstr = " (" & TesttoSplit & ")"
            Sottotitolo = String.Format(mSottotitolo, cbIngressi.SelectedItem.ToString & UMstr, mInizio.ToString(mDateFormat & " HH:mm:ss"), mFine.ToString(mDateFormat & " HH:mm:ss"))
        Else
            ' Text formats copy the labels verbatim, units included.
            tRec.NumeroCampioni = lCampVal.Text
            tRec.Minimo = lMinVal.Text
            tRec.Massimo = lMaxVal.Text
            tRec.Media = lMediaVal.Text
            tRec.DeviazioneStandard = lDevVal.Text
            tRec.Varianza = lVarVal.Text
            mExpData.Add(tRec)
            Sottotitolo = String.Format(mSottotitolo, cbIngressi.SelectedItem.ToString, mInizio.ToString(mDateFormat & " HH:mm:ss"), mFine.ToString(mDateFormat & " HH:mm:ss"))
        End If

        crAll.SummaryInfo.ReportComments = Sottotitolo
        crAll.SummaryInfo.ReportAuthor = mUserRep & NomeUtente
        crAll.SummaryInfo.ReportTitle = "Ralravik Telecontrollo - " & mStatisticheStr
        ' The report is bound to whichever list matches the record type filled above.
        If iIsInt Then
            crAll.SetDataSource(mExpDataInt)
        Else
            crAll.SetDataSource(mExpData)
        End If
        Return notEmpty
    End Function
    Private Sub tsbEsporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbEsporta.Click
        RaiseEvent UserActive()
        If cbIngressi.Items.Count <= 0 Then Exit Sub
        Dim tiposalva As cEsporta.TIPO_ESPORTA
        ' The cases must follow the order of the items in cbExp: 0 EXCEL, 1 WORD, 2 PDF, 3 RTF.
        Select Case cbExp.SelectedIndex
            Case 0
                tiposalva = cEsporta.TIPO_ESPORTA.EXCEL
            Case 1
                tiposalva = cEsporta.TIPO_ESPORTA.WORD
            Case 2
                tiposalva = cEsporta.TIPO_ESPORTA.PDF
            Case 3
                tiposalva = cEsporta.TIPO_ESPORTA.RTF
        End Select
        ' Export starts from ExportDir, which Esporta updates after a successful save.
        Esporta(ExportDir, tiposalva, mUtente.Nome)
    End Sub
    Private Sub cbExp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbExp.SelectedIndexChanged
        RaiseEvent UserActive()
    End Sub
#End Region

#Region " UPDATE LANGUAGE"
    Private mLang As cLanguage
    ''' <summary>
    ''' Reads the shared caption from the Generali section, then the form's own entries; each lookup
    ''' gets the current value as fallback, so missing keys keep the existing text.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ILanguage.UpdateLanguage
        mLang = Lang
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
        If Lang.SetSection("fStatistiche") Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            tsbCalcola.ToolTipText = Lang.CercaVoce("tsbCalcola", tsbCalcola.ToolTipText)
            tslIngresso.Text = Lang.CercaVoce("tslIngresso", tslIngresso.Text)
            tsbEsporta.ToolTipText = Lang.CercaVoce("tsbEsporta", tsbEsporta.ToolTipText)
            bStampa.ToolTipText = Lang.CercaVoce("bStampa", bStampa.ToolTipText)
            bAnteprima.ToolTipText = Lang.CercaVoce("bAnteprima", bAnteprima.ToolTipText)
            tsbTempo.ToolTipText = Lang.CercaVoce("tsbTempo", tsbTempo.ToolTipText)
            tsbParDistr.ToolTipText = Lang.CercaVoce("tsbParDistr", tsbParDistr.ToolTipText)
            bArchivio.ToolTipText = Lang.CercaVoce("bArchivio", bArchivio.ToolTipText)
            gbVal.Text = Lang.CercaVoce("gbVal", gbVal.Text)
            lCamp.Text = Lang.CercaVoce("lCamp", lCamp.Text)
            lMedia.Text = Lang.CercaVoce("lMedia", lMedia.Text)
            lMin.Text = Lang.CercaVoce("lMin", lMin.Text)
            lMax.Text = Lang.CercaVoce("lMax", lMax.Text)
            lDev.Text = Lang.CercaVoce("lDev", lDev.Text)
            lVar.Text = Lang.CercaVoce("lVar", lVar.Text)
            gbDistr.Text = Lang.CercaVoce("gbDistr", gbDistr.Text)
            mErrIngr = Lang.CercaVoce("mErrIngr", mErrIngr)
            mErrGr = Lang.CercaVoce("mErrGr", mErrGr)
            mErrArch = Lang.CercaVoce("mErrArch", mErrArch)
            mNumCampioniStr = Lang.CercaVoce("mNumCampioniStr", mNumCampioniStr)
            mMinimoStr = Lang.CercaVoce("mMinimoStr", mMinimoStr)
            mMassimoStr = Lang.CercaVoce("mMassimoStr", mMassimoStr)
            mMediaStr = Lang.CercaVoce("mMediaStr", mMediaStr)
            mDevStdStr = Lang.CercaVoce("mDevStdStr", mDevStdStr)
            mVarianzaStr = Lang.CercaVoce("mVarianzaStr", mVarianzaStr)
            mStatisticheStr = Lang.CercaVoce("mStatisticheStr", mStatisticheStr)
            ' A translated subtitle must keep the {0}, {1} and {2} placeholders that String.Format
            ' fills.
            mSottotitolo = Lang.CercaVoce("mSottotitolo", mSottotitolo)
            mUserRep = Lang.CercaVoce("mUserRep", mUserRep)
        End If
    End Sub
#End Region

End Class
