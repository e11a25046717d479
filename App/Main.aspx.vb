' Builds and drives a trend-chart page. On the first request it fills the page, archive, export
' and background lists, deletes old PNG images, and loads the chart from the selected page's
' configured channels and alarm thresholds. Most actions follow the same pattern: set properties
' on MyGraph, call Visualizza, then call AggiornaText so the date and scale text boxes match the
' graph. Page fields are rebuilt on every request, so the checklist-row map, the channel count,
' the first-load flag and the minimum sampling time are carried between postbacks in ViewState.
' Page_Load must run before the graph's Load handler, because it sets MyMaster and applies the
' translated strings that the other handlers read.
Imports WindowsControlLibrary1
Imports WindowsControlLibrary1.CtlState
Imports System
Imports System.IO
Imports ClassiBase
Imports ConfigurazioneCanali
Imports System.Threading
Imports ConfigurazioneDB

Partial Class Main
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState, ILanguage

    ''' <summary>
    ''' Per-request channel objects indexed by configuration slot. CaricaPagina fills only slots 0
    ''' to 2, while CambiaVis indexes this array by checklist row.
    ''' </summary>
    Private Canale(3) As Canale
    ''' <summary>
    ''' Alarm objects. CaricaPagina indexes them by configuration slot 0 to 3, and CambiaVis indexes
    ''' them by the running count of selected alarms.
    ''' </summary>
    Private Allarme(3) As Allarme
    'Configurazione
    Private ConfPagine As New cConfTrend
    ''' <summary>
    ''' The page configuration that matches the current ddlPagina text. It is reloaded from
    ''' ConfPagine in every method that needs it, because it does not survive a postback.
    ''' </summary>
    Private mMyPag As cPaginaTrend
    Private ListaIngressi As New cConfCanali
    ''' <summary>
    ''' Set to True only when CaricaPagina gets past its page-key check. MyGraph_Load then knows
    ''' whether it still has to draw the graph itself.
    ''' </summary>
    Private mLoad As Boolean = False
    ''' <summary>
    ''' True until a scale factor has been chosen for the first page shown. It is stored in
    ''' ViewState under "Primo", so later page switches keep the user's zoom.
    ''' </summary>
    Private mPrimo As Boolean = True
    ''' <summary>
    ''' Re-entry guards that reset on every request because a new page object is created each time.
    ''' Within one postback they stop a TextChanged event and a button click from both applying the
    ''' same change.
    ''' </summary>
    Private mCambiaScala As Boolean = False
    Private mCambiaIntervallo As Boolean = False
    Private mCambiaArchivio As Boolean = False
    ''' <summary>
    ''' Maps each checklist row to its configuration slot. The first mMyNumCanali rows are channels
    ''' from slots 0 to 2 and the rows after them are alarms from slots 0 to 3, giving seven entries
    ''' at most.
    ''' </summary>
    Private mCbRel(6) As Integer
    Private mArchive As String = ""
    ''' <summary>
    ''' Connection string for the chosen historical archive, built in CambiaArchivio by replacing
    ''' the fixed archive name in the global connection string.
    ''' </summary>
    Private mMyConnStr As String = ""
    Private MyMaster As MasterPopup
    Private mMyNumCanali As Integer = 0
    ''' <summary>
    ''' Compared with the configured channel and alarm IDs to mean an empty slot. UpdateLanguage can
    ''' translate it, so the configuration must use the same translated word.
    ''' </summary>
    Private mNessuno As String = "Nessuno"
    Private mInInv As String = "Data di Inizio non valida!"
    Private mFineInv As String = "Data di Fine non valida!"
    Private mValAltoInv As String = "Valore alto di scala non valido!"
    Private mValBassoInv As String = "Valore basso di scala non valido!"
    Private mNero As String = "Nero"
    Private mBianco As String = "Bianco"

    ''' <summary>
    ''' Saves all seven row-to-slot entries to ViewState under "cbRel0" to "cbRel6", so CambiaVis
    ''' can map checklist rows back to slots after a postback.
    ''' </summary>
    Private Sub SalvaCB()
        Dim i As Integer

        For i = 0 To 6
            ViewState("cbRel" & i) = mCbRel(i)
        Next
    End Sub

    ''' <summary>
    ''' Restores the row-to-slot map from ViewState. Entries that were never saved keep their
    ''' current value, which is zero on a fresh request.
    ''' </summary>
    Private Sub CaricaCB()
        Dim myCC As Object
        Dim i As Integer


        For i = 0 To 6
            myCC = ViewState("cbRel" & i)
            If Not myCC Is Nothing Then
                mCbRel(i) = CInt(myCC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the first-load flag from ViewState. When nothing is stored yet, mPrimo keeps its
    ''' initial True.
    ''' </summary>
    Private Sub CaricaPrimo()
        Dim myCC As Object

        myCC = ViewState("Primo")
        If Not myCC Is Nothing Then
            mPrimo = CBool(myCC)
        End If
    End Sub

    ''' <summary>
    ''' Stores the channel count, which is the boundary between channel rows and alarm rows in
    ''' clbTrend.
    ''' </summary>
    Private Sub SalvaNumCanali()

        ViewState("MyNumCanali") = mMyNumCanali

    End Sub

    Private Sub CaricaNumCanali()

        Dim myCC As Object

        myCC = ViewState("MyNumCanali")
        If Not myCC Is Nothing Then
            mMyNumCanali = CInt(myCC)
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request after Page_Load has set MyMaster. It reloads the page and input
    ''' configurations each time, because CaricaPagina, CambiaVis and DefaultZoom look entries up in
    ''' them.
    ''' </summary>
    Protected Sub MyGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyGraph.Load
        ConfPagine.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        ConfPagine.CaricaDati()
        ListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        ListaIngressi.CaricaDati()
        Me.MyGraph.DateFormat = MyMaster.MyGlobal.mDateFormat


        ' All list filling and the initial draw happen only on the first request. On a postback
        ' the lists and the graph state come back from the previous request.
        If Not IsPostBack Then
            Dim cult As IFormatProvider = System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat
            Dim Sep As String = CType(cult, System.Globalization.DateTimeFormatInfo).TimeSeparator

            ' The calendar format uses the global date pattern plus a time part built with the
            ' current UI culture's time separator. With a "." separator the time part becomes
            ' "HH.mm.ss".
            Me.CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " " & "HH:mm:ss".Replace(":", Sep)
            Me.CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " " & "HH:mm:ss".Replace(":", Sep)


            ddlPagina.Items.Clear()
            ' When group access is enabled, a page is listed only if Appartiene reports a positive
            ' count for the current user. Otherwise every configured page is listed.
            If MyMaster.MyGlobal.gAbGruppi Then
                For Each myPag As cPaginaTrend In ConfPagine.Tipi.Values
                    If myPag.Appartiene(ListaIngressi, MyMaster.MyGlobal.gUtente) > 0 Then
                        ddlPagina.Items.Add(myPag.Descrizione)
                    End If
                Next
            Else
                For Each myPag As cPaginaTrend In ConfPagine.Tipi.Values
                    ddlPagina.Items.Add(myPag.Descrizione)
                Next
            End If

            ' The first archive entry is the fixed live archive name, which CambiaArchivio
            ' substitutes in the connection string. The historical archives follow it, but only
            ' when SerHistDB is true.
            ddlArchivio.Items.Clear()
            ddlArchivio.Items.Add("CEAMTF")
            Dim ICDB As New cInstallDB
            ICDB.ConnectionString = MyMaster.MyGlobal.gConnStr
            If ICDB.SerHistDB Then
                For Each strTmp As String In ICDB.HistoricalDb
                    ddlArchivio.Items.Add(strTmp)
                Next
            End If

            Me.ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            Me.ddlEsporta.Items.Add("Word")
            Me.ddlEsporta.Items.Add("PDF")
            Me.ddlEsporta.Items.Add("RTF")

            Me.ddlSfondo.Items.Clear()
            ddlSfondo.Items.Add(mNero)
            ddlSfondo.Items.Add(mBianco)

            'Carica le etichette
            MyGraph.ConnectionString = MyMaster.MyGlobal.gConnStr
            MyGraph.ValoriEtichette = True
            MyGraph.ScalaEtichette = True
            MyGraph.ReportEtichette = True

            ' Chart images are kept under ~/Images. If the folder is missing it is created and the
            ' current Windows identity is given Modify rights on it, so image files can be written
            ' and later deleted.
            Dim myPath As String = Server.MapPath("~/Images") & IO.Path.DirectorySeparatorChar
            If Not My.Computer.FileSystem.DirectoryExists(myPath) Then
                My.Computer.FileSystem.CreateDirectory(myPath)
                AddDirectorySecurity(myPath, System.Security.Principal.WindowsIdentity.GetCurrent().Name, Security.AccessControl.FileSystemRights.Modify, Security.AccessControl.AccessControlType.Allow)
            End If
            For Each myFile As String In My.Computer.FileSystem.GetFiles(myPath)
                Dim myInfo As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(myFile)
                ' Deletes only .png files created more than one minute before now, so images from
                ' recent requests stay available.
                If myInfo.Extension = ".png" And myInfo.CreationTime < Now.AddMinutes(-1) Then
                    My.Computer.FileSystem.DeleteFile(myFile)
                End If
            Next
            ' CaricaPagina draws the graph itself when it finds the selected page. The fallback
            ' draw below runs only when no matching page was found and mLoad stayed False.
            CaricaPagina()
            If Not mLoad Then
                MyGraph.Visualizza()
                AggiornaText()
            End If

        End If

    End Sub

    Protected Sub bZoomIn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bZoomIn.Click
        MyGraph.ZoomIn()
        AggiornaText()
    End Sub

    Protected Sub bZoomOut_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bZoomOut.Click
        MyGraph.ZoomOut()
        AggiornaText()
    End Sub


    Protected Sub bIndietro_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bIndietro.Click
        MyGraph.PreviousPage()
        AggiornaText()
    End Sub

    Protected Sub bAvanti_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bAvanti.Click
        MyGraph.NextPage()
        AggiornaText()
    End Sub

    Protected Sub ddlPagina_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlPagina.SelectedIndexChanged
        CaricaPagina()
    End Sub

    ''' <summary>
    ''' Rebuilds the checklist, the graph channels and the alarms from the selected page
    ''' configuration, then sets the scale and draws. It also records the shortest sampling time
    ''' among the visible channels, which the default zoom uses.
    ''' </summary>
    Private Sub CaricaPagina()
        Dim CountCanali As Integer = 0
        Dim Cont As Integer = 0
        Dim NotCrea As Boolean = False
        Dim tmpMin As Integer = 100000
        Dim myP As Integer
        Dim MyMin As Integer
        Dim myKey As String
        ' mLoad is cleared first and set again only at the end, so an early exit leaves
        ' MyGraph_Load to draw the graph.
        mLoad = False
        MyGraph.PubCaricaStato()

        myKey = ddlPagina.Text
        ' If the dropdown text does not match a configured page, the method exits and the graph
        ' and checklist are left as they were.
        If Not ConfPagine.Tipi.Contains(myKey) Then
            Exit Sub
        End If

        mMyPag = ConfPagine.Tipi(myKey)
        mMyNumCanali = 0

        clbTrend.Items.Clear()
        ' Only three channel slots are read. A slot is used when it is not the empty-slot word,
        ' its input exists, and, under group access, the user belongs to the input's groups.
        For Cont = 0 To 2
            Canale(Cont) = New Canale
            If mMyPag.IDIngresso(Cont) <> mNessuno Then
                NotCrea = False
                If Me.ListaIngressi.Tipi.Contains(mMyPag.IDIngresso(Cont)) Then
                    Dim I As cIngresso = Me.ListaIngressi.Tipi(mMyPag.IDIngresso(Cont))
                    'controlla la visibilità
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(I.Gruppi) Then
                            NotCrea = True
                        Else
                            NotCrea = False
                        End If
                    Else
                        NotCrea = True
                    End If

                    ' Visible channels are packed into consecutive checklist rows and graph
                    ' indices. If slots 0 and 2 are visible, rows 0 and 1 map to slots 0 and 2
                    ' through mCbRel.
                    If NotCrea Then
                        With Canale(Cont)
                            .Nome = mMyPag.IDIngresso(Cont)
                            .MyPen = WindowsControlLibrary1.cGraphClass.PenToInt(mMyPag.IntToPen(mMyPag.Colore(Cont)))
                            .Descrizione = I.Descrizione
                            'determina la velocità di campionamento
                            myP = I.TempoCampionamento
                            ' tmpMin keeps the smallest sampling time of the visible channels. It
                            ' stays at 100000 if no channel is visible.
                            If myP < tmpMin Then tmpMin = myP
                        End With


                        ' Each visible channel's row is pre-selected in clbTrend, because all
                        ' visible channels are drawn at first.
                        mCbRel(CountCanali) = Cont
                        clbTrend.Items.Add(mMyPag.IDIngresso(Cont))
                        clbTrend.Items.Item(CountCanali).Selected = True

                        CountCanali += 1
                        MyGraph.Etichette(CountCanali - 1) = I.ListaEtichette
                        MyGraph.Canali(CountCanali - 1) = Canale(Cont)
                    End If
                End If
            End If
        Next
        mMyNumCanali = CountCanali
        SalvaNumCanali()


        Dim CountAllarmi As Integer = 0
        ' AllarmeIndex is 1-based: zero means no alarm, and the alarm type and set point are read
        ' at index minus one. Errore_Com and NONE alarm types are never added.
        For Cont = 0 To 3
            Allarme(Cont) = New Allarme
            If mMyPag.AllarmeIng(Cont) <> mNessuno And mMyPag.AllarmeIndex(Cont) > 0 Then
                NotCrea = False
                If Me.ListaIngressi.Tipi.Contains(mMyPag.AllarmeIng(Cont)) Then

                    Dim I As cIngresso = Me.ListaIngressi.Tipi(mMyPag.AllarmeIng(Cont))
                    'controlla la visibilità
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(I.Gruppi) Then
                            NotCrea = True
                        Else
                            NotCrea = False
                        End If
                    Else
                        NotCrea = True
                    End If
                End If

                If NotCrea Then
                    If Me.ListaIngressi.Tipi.Contains(mMyPag.AllarmeIng(Cont)) Then

                        Dim I As cIngresso = Me.ListaIngressi.Tipi(mMyPag.AllarmeIng(Cont))
                        'Controllo se l'allarme è un allarme sonda. Se lo è NON lo aggiungo
                        If Not I.Allarme(mMyPag.AllarmeIndex(Cont) - 1) = cIngresso.TIPO_ALLARME.Errore_Com And Not I.Allarme(mMyPag.AllarmeIndex(Cont) - 1) = cIngresso.TIPO_ALLARME.NONE Then
                            Dim StrTemp As String
                            With Allarme(Cont)
                                .Valore = I.SetPoint(mMyPag.AllarmeIndex(Cont) - 1)
                                StrTemp = VariabiliGlobali.StringaTipoAllarme(I.Allarme(mMyPag.AllarmeIndex(Cont) - 1)) & " " & .Valore & " " & mMyPag.AllarmeIng(Cont)
                                .Nome = StrTemp
                                .MyPen = mMyPag.AllarmeColore(Cont)
                                .Descrizione = StrTemp
                            End With
                            ' Alarm rows start right after the channel rows. With two channels and
                            ' a visible alarm in slot 1, row 2 maps to slot 1.
                            mCbRel(mMyNumCanali + CountAllarmi) = Cont
                            CountAllarmi = CountAllarmi + 1
                            MyGraph.Allarmi(CountAllarmi - 1) = Allarme(Cont)
                            clbTrend.Items.Add(StrTemp)
                            clbTrend.Items.Item(mMyNumCanali + CountAllarmi - 1).Selected = True
                        End If
                    End If
                End If
            End If
        Next
        ' SalvaCB runs only after both loops, so the saved map covers every channel and alarm row.
        MyGraph.NumAllarmi = CountAllarmi

        SalvaCB()

        MyGraph.ScaleTop = CInt(mMyPag.LimiteAlto)
        MyGraph.ScaleBottom = CInt(mMyPag.LimiteBasso)
        MyGraph.NumCanali = CountCanali
        CaricaPrimo()
        ' The scale factor is chosen only for the first page shown. It uses the page's own Zoom
        ' when that is positive, and otherwise the same table search as DefaultZoom.
        If mPrimo Then
            If mMyPag.Zoom > 0 Then
                MyGraph.ScaleFactor = mMyPag.Zoom
            Else
                MyMin = 1
                ' The loop scans mRappSecPix from index 15 down to 0 and picks the highest index
                ' whose entry does not exceed tmpMin \ 5, then adds one. If no entry fits, the
                ' factor stays 1. For a 60-second minimum the value compared is 12.
                For myP = 1 To 16
                    If tmpMin \ 5 >= WindowsControlLibrary1.cGraphClass.mRappSecPix(16 - myP) Then
                        MyMin = (16 - myP) + 1
                        Exit For
                    End If
                Next
                MyGraph.ScaleFactor = MyMin
            End If

            mPrimo = False
        End If
        ' mPrimo is always written back, so after the first load it stays False for the rest of
        ' the session's postbacks.
        Me.ViewState("Primo") = mPrimo

        ' The minimum sampling time is stored so DefaultZoom can repeat the scale-factor search
        ' without rebuilding the channels.
        Me.ViewState("MinCamp") = tmpMin

        MyGraph.Visualizza()
        AggiornaText()
        mLoad = True
    End Sub

    ''' <summary>
    ''' Copies the graph's current time range and scale limits into the text boxes. Every action
    ''' that changes the view calls it, so the inputs never show stale values.
    ''' </summary>
    Private Sub AggiornaText()
        tbDa.Text = Format(MyGraph.DataInizio, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
        tbA.Text = Format(MyGraph.DataFine, MyMaster.MyGlobal.mDateFormat & " HH:mm:ss")
        tbBasso.Text = MyGraph.ScaleBottom
        tbAlto.Text = MyGraph.ScaleTop
    End Sub


    Protected Sub bIntervallo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bIntervallo.Click
        CambiaIntervallo()
    End Sub

    ''' <summary>
    ''' Reads the start date from tbDa and the end date from tbA using the current culture. An
    ''' unparseable date redraws the unchanged graph and shows the matching message in the time
    ''' panel.
    ''' </summary>
    Private Sub CambiaIntervallo()
        Dim d1, d2 As Date
        ' Because of this guard, clicking bOkTempo or bIntervallo in the same postback applies the
        ' interval only once.
        If mCambiaIntervallo Then Exit Sub
        mCambiaIntervallo = True
        MyGraph.PubCaricaStato()

        If IsDate(tbDa.Text.Trim) Then
            d2 = CDate(tbDa.Text.Trim)
        Else
            MyGraph.Visualizza()
            MyMaster.MyGlobal.VisMessMan(UpPanelTempo, mInInv)
            Return
        End If

        If IsDate(tbA.Text.Trim) Then
            d1 = CDate(tbA.Text.Trim)
        Else
            MyGraph.Visualizza()
            MyMaster.MyGlobal.VisMessMan(UpPanelTempo, mFineInv)
            Return
        End If


        MyGraph.VisualizzaIntervallo(d2, d1)
        AggiornaText()
    End Sub



    Protected Sub bScala_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bScala.Click
        CambiaScala()
    End Sub

    ''' <summary>
    ''' Applies the top and bottom scale limits typed by the user. The top and bottom text boxes,
    ''' the scale button and OkButton all call this method, and the guard makes it run at most once
    ''' per request.
    ''' </summary>
    Private Sub CambiaScala()

        Dim value1, Value2 As Integer

        If mCambiaScala Then Exit Sub
        mCambiaScala = True
        MyGraph.PubCaricaStato()


        ' IsNumeric accepts decimals and CInt rounds them to even, so "12.5" becomes 12. If either
        ' value is invalid, the graph is redrawn unchanged and a message is shown.
        If IsNumeric(Trim(tbAlto.Text)) Then
            value1 = CInt(Trim(tbAlto.Text))
        Else
            MyGraph.Visualizza()
            MyMaster.MyGlobal.VisMessMan(UpdatePanelScala, mValAltoInv)
            Return
        End If

        If IsNumeric(Trim(tbBasso.Text)) Then
            Value2 = CInt(Trim(tbBasso.Text))
        Else
            MyGraph.Visualizza()
            MyMaster.MyGlobal.VisMessMan(UpdatePanelScala, mValBassoInv)
            Return
        End If


        MyGraph.ScaleTop = value1
        MyGraph.ScaleBottom = Value2
        MyGraph.Visualizza()
        AggiornaText()
    End Sub

    ''' <summary>
    ''' Switches the graph to the archive chosen in ddlArchivio. The end time is taken from the
    ''' archive name when it parses, and otherwise set to now, then the default zoom is applied.
    ''' </summary>
    Private Sub CambiaArchivio()
        Dim NomeArchivio As String
        Dim myTime As Date
        If mCambiaArchivio Then Exit Sub
        mCambiaArchivio = True
        MyGraph.PubCaricaStato()


        NomeArchivio = ddlArchivio.SelectedItem.ToString
        mArchive = NomeArchivio
        ' The archive is selected by replacing the fixed archive name in the global connection
        ' string with the chosen name. Picking the first list entry leaves the string unchanged.
        mMyConnStr = MyMaster.MyGlobal.gConnStr.Replace("CEAMTF", NomeArchivio)

        myTime = Now

        Try
            Dim DataStr As String = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
            Dim Sep As String = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator

            ' The culture's short date pattern is reduced to single-letter day and month and
            ' two-digit year, so digits taken from the archive name can be put in place of the
            ' letters.
            DataStr = DataStr.Replace("dd", "d")
            DataStr = DataStr.Replace("MM", "M")
            DataStr = DataStr.Replace("yyyy", "yy")

            ' Characters 7-8 of the name are the year, 9-10 the month and 11-12 the day. For a
            ' name ending in "240315103045" with pattern "dd/MM/yyyy", the date becomes "15/03/24"
            ' and the time "10:30:45".
            DataStr = DataStr.Replace("d", NomeArchivio.Substring(11, 2))
            DataStr = DataStr.Replace("M", NomeArchivio.Substring(9, 2))
            DataStr = DataStr.Replace("yy", NomeArchivio.Substring(7, 2))
            ' A name shorter than 19 characters, or text that does not convert to a date, throws
            ' here. The empty Catch then keeps myTime as the current time.
            myTime = DataStr & " " & NomeArchivio.Substring(13, 2) & Sep & NomeArchivio.Substring(15, 2) & Sep & NomeArchivio.Substring(17, 2)
        Catch ex As Exception

        End Try

        Me.MyGraph.ConnectionString = mMyConnStr
        MyGraph.DataFineUt = myTime
        DefaultZoom()
    End Sub

    ''' <summary>
    ''' Rebuilds the drawn channels and alarms from the rows ticked in clbTrend. It uses the
    ''' row-to-slot map and the channel count from ViewState, because the configuration arrays are
    ''' indexed by slot, not by row.
    ''' </summary>
    Private Sub CambiaVis()
        Dim CountCanali As Integer = 0
        Dim CountAllarmi As Integer = 0
        Dim myKey As String
        MyGraph.PubCaricaStato()

        ' The map and the count must be restored before the loop. Without them every row would map
        ' to slot 0 and every row would be treated as an alarm.
        CaricaCB()
        CaricaNumCanali()


        myKey = ddlPagina.Text
        If Not ConfPagine.Tipi.Contains(myKey) Then
            Exit Sub
        End If


        mMyPag = ConfPagine.Tipi(myKey)

        For Cont As Integer = 0 To clbTrend.Items.Count - 1
            ' Rows below mMyNumCanali are channels and are packed into graph indices in order. The
            ' rows after them are alarms, numbered by CountAllarmi.
            If Cont < mMyNumCanali Then
                Canale(Cont) = New Canale
                If mMyPag.IDIngresso(mCbRel(Cont)) <> mNessuno Then
                    If clbTrend.Items.Item(Cont).Selected Then
                        With Canale(Cont)
                            .Nome = mMyPag.IDIngresso(mCbRel(Cont))
                            .MyPen = WindowsControlLibrary1.cGraphClass.PenToInt(mMyPag.IntToPen(mMyPag.Colore(mCbRel(Cont))))
                            'Descrizione
                            If ListaIngressi.Tipi.Contains(.Nome) Then
                                Dim I As cIngresso = Me.ListaIngressi.Tipi(.Nome)
                                .Descrizione = I.Descrizione()
                                MyGraph.Etichette(CountCanali) = I.ListaEtichette
                            End If
                        End With
                        CountCanali += 1
                        MyGraph.Canali(CountCanali - 1) = Canale(Cont)
                    End If
                End If
            Else
                Allarme(CountAllarmi) = New Allarme
                If mMyPag.AllarmeIng(mCbRel(Cont)) <> mNessuno Then
                    If clbTrend.Items.Item(Cont).Selected Then
                        Dim StrTemp As String
                        'controlla l'allarme
                        If Me.ListaIngressi.Tipi.Contains(mMyPag.AllarmeIng(mCbRel(Cont))) Then
                            Dim I As cIngresso = Me.ListaIngressi.Tipi(mMyPag.AllarmeIng(mCbRel(Cont)))
                            'Controllo se l'allarme è un allarme sonda. Se lo è NON lo aggiungo
                            If Not I.Allarme(mMyPag.AllarmeIndex(mCbRel(Cont)) - 1) = cIngresso.TIPO_ALLARME.Errore_Com And Not I.Allarme(mMyPag.AllarmeIndex(mCbRel(Cont)) - 1) = cIngresso.TIPO_ALLARME.NONE Then
                                With Allarme(CountAllarmi)
                                    .Valore = I.SetPoint(mMyPag.AllarmeIndex(mCbRel(Cont)) - 1)
                                    StrTemp = VariabiliGlobali.StringaTipoAllarme(I.Allarme(mMyPag.AllarmeIndex(mCbRel(Cont)) - 1)) & " " & .Valore & " " & mMyPag.AllarmeIng(mCbRel(Cont))
                                    .Nome = StrTemp
                                    .MyPen = mMyPag.AllarmeColore(mCbRel(Cont))
                                    .Descrizione = StrTemp
                                End With
                            End If
                        End If
                        ' CountAllarmi grows for each ticked alarm row whose slot is not the
                        ' empty-slot word.
                        CountAllarmi += 1
                        MyGraph.Allarmi(CountAllarmi - 1) = Allarme(CountAllarmi - 1)
                    End If
                End If
            End If
        Next
        ' The counts sent to the graph are the ticked totals, so unticked rows are simply not
        ' drawn.
        MyGraph.NumCanali = CountCanali
        MyGraph.NumAllarmi = CountAllarmi
        MyGraph.Visualizza()
        AggiornaText()
    End Sub


    Protected Sub clbTrend_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbTrend.SelectedIndexChanged
        CambiaVis()
    End Sub

    ''' <summary>
    ''' Runs before the controls' Load events. MyGraph_Load relies on MyMaster being set here and on
    ''' the translated empty-slot and colour words already being in place.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyMaster = Master

        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If
    End Sub

    Protected Sub tbDa_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDa.TextChanged

    End Sub

    Protected Sub tbA_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbA.TextChanged

    End Sub

    ''' <summary>
    ''' Returns the description of the input with the given ID, or an empty string when the ID is
    ''' not in ListaIngressi.
    ''' </summary>
    Private Function CercaDescrizione(ByVal ID As String) As String
        CercaDescrizione = ""
        Dim I As cMainIngresso

        If ListaIngressi.Tipi.Contains(ID) Then
            I = ListaIngressi.Tipi(ID)
            CercaDescrizione = I.Descrizione
        End If

    End Function

    ''' <summary>
    ''' Exports the graph in the format chosen in ddlEsporta. The user name is passed only when user
    ''' accounts are enabled and a user is logged in, and is empty otherwise.
    ''' </summary>
    Protected Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        Dim tipo As cEsporta.TIPO_ESPORTA
        Dim UserName As String = ""
        MyGraph.PubCaricaStato()

        ' Unknown text leaves tipo at its default value of zero.
        Select Case ddlEsporta.Text
            Case "Excel"
                tipo = cEsporta.TIPO_ESPORTA.EXCEL
            Case "Word"
                tipo = cEsporta.TIPO_ESPORTA.WORD
            Case "PDF"
                tipo = cEsporta.TIPO_ESPORTA.PDF
            Case "RTF"
                tipo = cEsporta.TIPO_ESPORTA.RTF
        End Select

        If MyMaster.MyGlobal.gAbUtenti AndAlso Not MyMaster.MyGlobal.gUtente Is Nothing Then
            UserName = MyMaster.MyGlobal.gUtente.Nome
        End If

        MyGraph.Esporta(tipo, UserName)

    End Sub

    ''' <summary>
    ''' Any choice other than the translated word for black gives a white background.
    ''' FromArgb(Black.ToArgb) produces an unnamed colour with black's ARGB value.
    ''' </summary>
    Protected Sub DropDownList1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ddlSfondo.SelectedIndexChanged
        MyGraph.PubCaricaStato()
        If ddlSfondo.Text = mNero Then
            MyGraph.Sfondo = Drawing.Color.FromArgb(Drawing.Color.Black.ToArgb)
        Else
            MyGraph.Sfondo = Drawing.Color.White
        End If
        MyGraph.Visualizza()
        AggiornaText()
    End Sub

    Protected Sub OkButton_Click(sender As Object, e As System.EventArgs) Handles OkButton.Click
        CambiaScala()
    End Sub

    ''' <summary>
    ''' Editing either scale box applies both limits at once, so an invalid value in the other box
    ''' still blocks the change.
    ''' </summary>
    Protected Sub tbBasso_TextChanged(sender As Object, e As System.EventArgs) Handles tbBasso.TextChanged
        CambiaScala()
    End Sub

    Protected Sub tbAlto_TextChanged(sender As Object, e As System.EventArgs) Handles tbAlto.TextChanged
        CambiaScala()
    End Sub

    Protected Sub bOkTempo_Click(sender As Object, e As System.EventArgs) Handles bOkTempo.Click
        CambiaIntervallo()
    End Sub

    Protected Sub bArchivio_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bArchivio.Click
        CambiaArchivio()

    End Sub

    Protected Sub bOkArchivio_Click(sender As Object, e As System.EventArgs) Handles bOkArchivio.Click
        CambiaArchivio()
    End Sub

    Protected Sub bZoomPred_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bZoomPred.Click
        MyGraph.PubCaricaStato()
        DefaultZoom()
    End Sub


    ''' <summary>
    ''' Resets the time scale to the page's configured Zoom, or derives it from the stored minimum
    ''' sampling time. With no stored value it uses 100000, which compares 20000 against the table.
    ''' </summary>
    Public Sub DefaultZoom()
        Dim myP As Integer
        Dim MyMin As Integer = 1
        Dim tmpMin As Integer = 100000
        Dim tmpObj As Object = Me.ViewState("MinCamp")
        Dim myKey As String

        ' Values come from ViewState, so this works on postbacks where CaricaPagina did not run.
        If Not tmpObj Is Nothing Then tmpMin = CInt(tmpObj)


        myKey = ddlPagina.Text
        If Not ConfPagine.Tipi.Contains(myKey) Then
            Exit Sub
        End If


        mMyPag = ConfPagine.Tipi(myKey)

        If mMyPag.Zoom > 0 Then
            MyGraph.ScaleFactor = mMyPag.Zoom
        Else

            For myP = 1 To 16
                If tmpMin \ 5 >= WindowsControlLibrary1.cGraphClass.mRappSecPix(16 - myP) Then
                    MyMin = (16 - myP) + 1
                    Exit For
                End If
            Next
            MyGraph.ScaleFactor = MyMin
        End If


        MyGraph.Visualizza()
        AggiornaText()

    End Sub

    ''' <summary>
    ''' Each text is looked up in the "Main" section, with the current text as the fallback, so
    ''' missing entries keep the Italian defaults. The graph control is updated even if the section
    ''' is missing.
    ''' </summary>
    Public Sub UpdateLanguage(Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("Main") Then


            ' The translated empty-slot word is compared with the configured IDs in CaricaPagina
            ' and CambiaVis.
            mNessuno = Lang.CercaVoce("Nessuno", mNessuno)
            mInInv = Lang.CercaVoce("InInv", mInInv)
            mFineInv = Lang.CercaVoce("FineInv", mFineInv)
            mValAltoInv = Lang.CercaVoce("ValAltoInv", mValAltoInv)
            mValBassoInv = Lang.CercaVoce("ValBassoInv", mValBassoInv)
            mNero = Lang.CercaVoce("Nero", mNero)
            mBianco = Lang.CercaVoce("Bianco", mBianco)

            Title = Lang.CercaVoce("Title", Title)

            'label
            Label1.Text = Lang.CercaVoce("label1", Label1.Text)

            Label2.Text = Lang.CercaVoce("label2", Label2.Text)

            Label3.Text = Lang.CercaVoce("label3", Label3.Text)

            Label4.Text = Lang.CercaVoce("label4", Label4.Text)

            Label5.Text = Lang.CercaVoce("label5", Label5.Text)

            Label6.Text = Lang.CercaVoce("label6", Label6.Text)

            Label7.Text = Lang.CercaVoce("label7", Label7.Text)

            Label8.Text = Lang.CercaVoce("label8", Label8.Text)

            lArchivio.Text = Lang.CercaVoce("lArchivio", lArchivio.Text)

            bZoomIn.ToolTip = Lang.CercaVoce("bZoomIn", bZoomIn.ToolTip)

            bZoomOut.ToolTip = Lang.CercaVoce("bZoomOut", bZoomOut.ToolTip)

            bZoomPred.ToolTip = Lang.CercaVoce("bZoomPred", bZoomPred.ToolTip)

            bIndietro.ToolTip = Lang.CercaVoce("bIndietro", bIndietro.ToolTip)

            bAvanti.ToolTip = Lang.CercaVoce("bAvanti", bAvanti.ToolTip)

            bIntervallo.ToolTip = Lang.CercaVoce("bIntervallo", bIntervallo.ToolTip)

            bScala.ToolTip = Lang.CercaVoce("bScala", bScala.ToolTip)

            bEsporta.ToolTip = Lang.CercaVoce("bEsporta", bEsporta.ToolTip)

            bArchivio.ToolTip = Lang.CercaVoce("bArchivio", bArchivio.ToolTip)

            ddlSfondo.ToolTip = Lang.CercaVoce("ddlSfondo", ddlSfondo.ToolTip)


        End If

        ' The graph receives the language object whether or not SetSection succeeded, so it can
        ' apply its own section.
        MyGraph.UpdateLanguage(Lang)

    End Sub
End Class
