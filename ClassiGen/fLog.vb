''' <summary>
''' Displays a date-filtered list of log events from a SQL Server "Log" table in a grid and lets the
''' user reload, export or print that list through a Crystal report. On load the range is preset to
''' the last 24 hours and CaricaDati fills the grid. CaricaDati also stores the parsed range in
''' mInizio and mFine, which PopolaCollection later writes into the report header. Export and print
''' read the grid cells, not the database, so they output whatever the last successful load showed.
''' Every command raises UserActive first, and UpdateLanguage replaces the default Italian captions
''' and messages with values from a cLanguage source.
''' </summary>
Public Class fLog
    Implements ClassiBase.ILanguage
#Region "Proprietà"
    Public Event UserActive()
    Public Event Export(ByVal ExpDir As String)


    Private mConnStr As String
    Private mInizio As Date
    Private mFine As Date
    Private mExportPath As String = "c:\"
    Private mTipiStampa As Collection


    '/* Nuovo: Preleva il formato data dall' app culture */
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mTempo As String = "Data/Ora"
    Private mValore As String = "Evento"


#End Region

#Region "Lingua"
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mRepTitle As String = "Nordis Controlli - Log Eventi"

    Private mInizioStr As String = "Il campo Inizio Ricerca deve essere una data valida."
    Private mMsgBoxCap As String = "Attenzione"
    Private mMsgBoxTitle As String = "Messaggio"
    Private mFineStr As String = "Il campo Fine Ricerca deve essere una data valida."
    Private mErrCar As String = "Errore nel caricamento: "
    Private mErrExp As String = "Errore nell'esportazione: "
    Private mErrSt As String = "Errore nella stampa: "

#End Region

#Region "Inizializzazione"
    Private Sub fLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default search range runs from exactly one day ago to now, written in the same
        ' format that CaricaDati later parses back with CDate.
        tbInizio.Text = Now.AddDays(-1).ToString(mDateFormat & " HH:mm:ss")
        tbFine.Text = Now.ToString(mDateFormat & " HH:mm:ss")

        '/* Carica elementi della lista */
        CaricaDati()
        ' This needs the combo to already contain items, otherwise setting index 0 throws.
        cbEsporta.SelectedIndex = 0
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal ConnectionString As String)
        InitializeComponent()
        mConnStr = ConnectionString

    End Sub

    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal Value As String)
            mConnStr = Value
        End Set
    End Property
    Public Property ExportPath() As String
        Get
            Return mExportPath
        End Get
        Set(ByVal Value As String)
            mExportPath = Value
        End Set
    End Property
#End Region

#Region "Public"
    ''' <summary>
    ''' Returns False when a date box fails validation (the function exits before any assignment),
    ''' when the connection cannot open, or when the query or grid fill fails. Each failure first
    ''' shows a message box. The grid is cleared and refilled only on success.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        '/* Nuovo: viene salvato in datetime, correzione per il caricamento nella datagridview */
        Dim strFineduepunti As String
        Dim strInizioduepunti As String

        If IsDate(tbInizio.Text.Trim) Then
            ' mInizio is stored before mFine is checked, so a bad end date still leaves the new
            ' start value in place for later report headers.
            mInizio = CDate(tbInizio.Text.Trim)
        Else
            MsgBox(mInizioStr, MsgBoxStyle.Information, mMsgBoxTitle)
            Exit Function
        End If
        If IsDate(tbFine.Text.Trim) Then
            mFine = CDate(tbFine.Text.Trim)
        Else
            MsgBox(mFineStr, MsgBoxStyle.Information, mMsgBoxTitle)
            Exit Function
        End If

        ' Set before the database work so the normal exit through End Using returns True, and the
        ' two catch blocks override it with False.
        CaricaDati = True
        Using Conn As New SqlClient.SqlConnection(mConnStr)
            Try
                Conn.Open()
            Catch exConn As Exception
                MsgBox(mErrCar & exConn.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
                Return False
            End Try

            Try
                ' In a custom format ":" is replaced by the culture's time separator, so any dots
                ' produced that way are turned back into colons. The parameters are sent as
                ' strings in year-day-month order, leaving the server to convert them when
                ' comparing with LG_Tempo.
                strInizioduepunti = mInizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                strFineduepunti = mFine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                Dim cmd As String
                Dim da As SqlClient.SqlDataAdapter
                Dim ds As DataSet
                ds = New DataSet
                cmd = "SELECT * FROM Log where LG_Tempo >= @Inizio and LG_Tempo<= @Fine order by LG_Tempo desc"
                da = New SqlClient.SqlDataAdapter(cmd, Conn)
                da.SelectCommand.Parameters.AddWithValue("@Inizio", strInizioduepunti)
                da.SelectCommand.Parameters.AddWithValue("@Fine", strFineduepunti)
                da.Fill(ds, "Log")

                ' Clearing happens only after Fill succeeds, so a failed query leaves the previous
                ' rows visible.
                dgwLog.Rows.Clear()
                Dim row As DataRow
                For Each row In ds.Tables("Log").Rows
                    ' Each row becomes two display strings: column 0 is the time in the form's
                    ' date format and column 1 is the trimmed message. PopolaCollection later
                    ' reads exactly these two cells.
                    dgwLog.Rows.Add(CDate(row("LG_Tempo")).ToString(mDateFormat & " HH:mm:ss"), row("LG_Msg").ToString.Trim)
                Next row
            Catch ex As Exception
                MsgBox(mErrCar & ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
                Return False
            End Try
        End Using
    End Function
#End Region

#Region "Comandi"
    Private Sub bCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCerca.Click
        RaiseEvent UserActive()
        CaricaDati()
    End Sub

    Private Sub bEsporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsporta.Click
        Dim Ex As ClassiBase.cEsporta
        Dim ToExp As CrystalDecisions.CrystalReports.Engine.ReportDocument

        RaiseEvent UserActive()

        Dim crAll As New crLog
        Dim Title As String = ""

        Ex = New ClassiBase.cEsporta
        ToExp = crAll
        PopolaCollection(ToExp)

        ' Text other than the four listed formats leaves TipoEsporta as cEsporta set it.
        Select Case cbEsporta.Text
            Case "Excel"
                Ex.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.Excel
            Case "Word"
                Ex.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.Word
            Case "PDF"
                Ex.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.PDF
            Case "RTF"
                Ex.TipoEsporta = ClassiBase.cEsporta.TIPO_ESPORTA.RTF
        End Select
        Ex.MyReportDocument = ToExp
        Ex.FileName = "Log"

        ' On success the Export event passes the directory reported by the exporter, which may
        ' differ from mExportPath. On failure the exporter's own message is shown.
        If Ex.EsportaWindows(mExportPath) Then
            RaiseEvent Export(Ex.ExportDirectory)
        Else
            MsgBox(mErrExp & Ex.ExMessage, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If
        crAll.Close()
        crAll.Dispose()
    End Sub
    Private Sub PopolaCollection(ByVal crAll As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        Dim singoloTipo As cLogStampa
        Dim Riga As Integer

        ' A fresh collection is built on each call, so repeated exports or prints never accumulate
        ' rows. Keys are "K" plus the row index (K0, K1, …), unique within one build.
        mTipiStampa = New Collection
        If dgwLog.RowCount > 0 Then
            For Riga = 0 To dgwLog.RowCount - 1
                singoloTipo = New cLogStampa
                With singoloTipo
                    .Tempo = dgwLog.Rows(Riga).Cells(0).Value.ToString
                    .Evento = dgwLog.Rows(Riga).Cells(1).Value.ToString
                End With
                mTipiStampa.Add(singoloTipo, "K" & Riga.ToString)
            Next Riga
        End If
        '/* Nuovo: uso mValore mTempo, più internazionalizzazione per le date */
        crAll.DataDefinition.FormulaFields("Tempo").Text = "'" & mTempo.Replace("'", "''") & "'"
        crAll.DataDefinition.FormulaFields("Evento").Text = "'" & mValore.Replace("'", "''") & "'"
        ' The period shown comes from the dates stored by the last CaricaDati call, e.g. "Dal
        ' 01/02/24 10:00:00 al 02/02/24 10:00:00".
        crAll.SummaryInfo.ReportComments = mDal & mInizio.ToString(mDateFormat & " HH:mm:ss") & mAl & mFine.ToString(mDateFormat & " HH:mm:ss")
        crAll.SummaryInfo.ReportTitle = mRepTitle
        crAll.SetDataSource(mTipiStampa)

    End Sub

    Private Sub bStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bStampa.Click
        Dim crAll As New crLog
        Dim Title As String = ""

        RaiseEvent UserActive()
        Try
            PopolaCollection(crAll)

            ' Printing happens only when the dialog returns OK, using its printer, copies,
            ' collation and page range. The Finally block disposes the report in every case.
            If pdLog.ShowDialog() = DialogResult.OK Then
                crAll.PrintOptions.PrinterName = pdLog.PrinterSettings.PrinterName
                crAll.PrintToPrinter(pdLog.PrinterSettings.Copies, pdLog.PrinterSettings.Collate, pdLog.PrinterSettings.FromPage, pdLog.PrinterSettings.ToPage)
            End If
        Catch ex As Exception
            MsgBox(mErrSt & ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
        Finally
            crAll.Close()
            crAll.Dispose()
        End Try
    End Sub

#End Region

#Region "Lingua_impl"
    ''' <summary>
    ''' Every lookup passes the current value as the fallback, so a missing entry keeps the existing
    ''' text. Shared captions come from the "Generali" section and form-specific ones from the
    ''' "fLog" keys.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        Dim KeyName As String
        Const KeyGen As String = "Generali"

        '/* Generali */
        If Lang.SetSection(KeyGen) Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            mMsgBoxTitle = Lang.CercaVoce("MsgBoxTitle", mMsgBoxTitle)
            '/* Toolbar */
            bCerca.ToolTipText = Lang.CercaVoce("bCerca", bCerca.ToolTipText)
            bEsporta.ToolTipText = Lang.CercaVoce("bEsporta", bEsporta.ToolTipText)
            bStampa.ToolTipText = Lang.CercaVoce("bStampa", bStampa.ToolTipText)
        End If

        KeyName = "fLog"
        If Lang.ContainsKey(KeyName) Then
            With Lang.Item(KeyName)
                If .ContainsKey("Tempo") Then
                    mTempo = .Item("Tempo").Valore
                    ' mTempo and mValore also feed the report's column formulas, so grid headers
                    ' and printed headers stay in step.
                    dgwLog.Columns(0).HeaderText = mTempo
                End If
                If .ContainsKey("Valore") Then
                    mValore = .Item("Valore").Valore
                    dgwLog.Columns(1).HeaderText = mValore
                End If
                If .ContainsKey("Dal") Then mDal = .Item("Dal").Valore
                If .ContainsKey("Al") Then mAl = .Item("Al").Valore
                If .ContainsKey("RepTitle") Then mRepTitle = .Item("RepTitle").Valore
                If .ContainsKey("InizioStr") Then mInizioStr = .Item("InizioStr").Valore
                If .ContainsKey("FineStr") Then mFineStr = .Item("FineStr").Valore
                If .ContainsKey("ErrCar") Then mErrCar = .Item("ErrCar").Valore
                If .ContainsKey("ErrExp") Then mErrExp = .Item("ErrExp").Valore
                If .ContainsKey("ErrSt") Then mErrSt = .Item("ErrSt").Valore
                '/* Form */
                If .ContainsKey("Title") Then Me.Text = .Item("Title").Valore
                If .ContainsKey("label1") Then l1.Text = .Item("label1").Valore
                If .ContainsKey("label2") Then l2.Text = .Item("label2").Valore
            End With
        End If
    End Sub
#End Region

End Class
