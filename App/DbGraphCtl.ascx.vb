' A web user control that draws a trend chart of up to three measurement channels and up to four
' alarm lines over a time window. On Load it reads the page and input configuration, copies the
' channels and alarms the user may see into the drawing state, and then renders. Rendering fixes
' the pixel sizes, passes them to mGraphClass, and sets the scale image URL. It then draws the
' grid, the alarms and each channel's stored data blocks into a bitmap, which goes into Session
' together with mGraphClass. Pagina must be set before Load, because the configuration lookup and
' the session keys depend on it, and the master page's timer tick refreshes UpdatePanel1.
Imports System.Drawing
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebParts
Imports ClassiBase.UtilityConv
Imports WindowsControlLibrary1

Partial Class RTGraphCtl
    Inherits System.Web.UI.UserControl
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Per-slot work copies filled by CaricaPagina; four elements each (indices 0 to 3), though
    ''' only the first three channel slots are ever filled.
    ''' </summary>
    Dim Canale(3) As CtlState.Canale
    Dim Allarme(3) As CtlState.Allarme

    ''' <summary>
    ''' Configuration of trend pages, looked up by mPagina; loaded from the configuration database
    ''' in Page_Load before CaricaPagina reads it.
    ''' </summary>
    Dim ConfPagine As New ConfigurazioneCanali.cConfTrend
    Dim mMyPag As ConfigurazioneCanali.cPaginaTrend
    ''' <summary>
    ''' Configured inputs keyed by input id, giving each channel its description, unit, sampling
    ''' time, groups, labels and alarm set points.
    ''' </summary>
    Dim ListaIngressi As New ConfigurazioneCanali.cConfCanali

    ''' <summary>
    ''' Set True at the end of CaricaPagina after it has rendered, so Page_Load renders again only
    ''' when CaricaPagina left early.
    ''' </summary>
    Dim mLoad As Boolean = False
    ''' <summary>
    ''' Pixel sizes fixed by ControllaDimensioni; they size the bitmap, the legend panels and the
    ''' handler URLs, and are copied into mGraphClass.
    ''' </summary>
    Dim tempPanGraphWidth As Integer
    Dim tempPbScalaWidth As Integer
    Dim tempPanGraphHeight As Integer
    Dim tempPbScalaHeight As Integer

    ''' <summary>
    ''' Declared WithEvents so MyMaster_TickTimer can handle the master page's TickTimer event;
    ''' assigned in Page_Init.
    ''' </summary>
    Private WithEvents MyMaster As MasterMain

    Dim mUM As String
    Dim mExMessage As String
    ''' <summary>
    ''' The culture's short date pattern with a four-digit year cut to two, e.g. "dd/MM/yyyy"
    ''' becomes "dd/MM/yy".
    ''' </summary>
    Dim mDateFormat As String = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")

    ''' <summary>
    ''' Now and one hour earlier, reached through text in the current date format; both are
    ''' recomputed whenever DateFormat is set.
    ''' </summary>
    Dim mMaxData As Date = Now.ToString(mDateFormat & " HH:mm:ss")
    Dim mMinData As Date = Now.AddHours(-1).ToString(mDateFormat & " HH:mm:ss")

    Dim mGraphClass As New cGraphClass
    ''' <summary>
    ''' The exposed properties read and write MyState, which is taken from mGraphClass; the two are
    ''' replaced together whenever DateFormat is set.
    ''' </summary>
    Dim MyState As CtlState = mGraphClass.Stato()
    Dim mMyNumCanali As Integer = 0

    Dim mTitle As String = ""
    Dim mPagina As String = ""


    Dim mHeight As Unit
    Dim mWidth As Unit
    Dim MyRand As Random = New Random

    ''' <summary>
    ''' Configured input id that marks an empty channel or alarm slot.
    ''' </summary>
    Dim mNessuno As String = "Nessuno"


#Region "Proprieta Esposte"

    ''' <summary>
    ''' Message of the last exception caught while loading or drawing; it is not cleared between
    ''' calls.
    ''' </summary>
    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    ''' <summary>
    ''' Key into ConfPagine and suffix of the session keys and handler URLs, so controls showing
    ''' different pages keep separate images.
    ''' </summary>
    <Personalizable()> _
    Property Pagina() As String
        Get
            Return mPagina
        End Get
        Set(ByVal Value As String)
            mPagina = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also creates a new cGraphClass and state, so ConnectionString, dates, channels
    ''' and other state must be set after it, as Page_Load does.
    ''' </summary>
    Property DateFormat() As String
        Get
            Return mDateFormat
        End Get
        Set(ByVal Value As String)
            mDateFormat = Value
            mMaxData = Now.ToString(mDateFormat & " HH:mm:ss")
            mMinData = Now.AddHours(-1).ToString(mDateFormat & " HH:mm:ss")
            mGraphClass = New cGraphClass
            MyState = mGraphClass.Stato()
        End Set
    End Property

    Property ConnectionString() As String
        Get
            Return MyState.ConnStr
        End Get
        Set(ByVal Value As String)
            MyState.ConnStr = Value
        End Set
    End Property

    Property DataInizio() As Date
        Get
            Return MyState.mDataInizio
        End Get
        Set(ByVal Value As Date)
            MyState.mDataInizio = Value
        End Set
    End Property

    Property DataFine() As Date
        Get
            Return MyState.mDataFine
        End Get
        Set(ByVal Value As Date)
            MyState.mDataFine = Value
        End Set
    End Property

    Property ScalaEtichette() As Boolean
        Get
            Return MyState.mScalaEtichette
        End Get
        Set(ByVal Value As Boolean)
            MyState.mScalaEtichette = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so Me(i) reads or writes channel i of the state; i is not range-checked
    ''' here.
    ''' </summary>
    Default Property Canali(ByVal temp As Integer) As CtlState.Canale
        Get
            Return MyState.mCanali(temp)
        End Get
        Set(ByVal Value As CtlState.Canale)
            MyState.mCanali(temp) = Value
        End Set
    End Property

    Property Allarmi(ByVal temp As Integer) As CtlState.Allarme
        Get
            Return MyState.mAllarmi(temp)
        End Get
        Set(ByVal Value As CtlState.Allarme)
            MyState.mAllarmi(temp) = Value
        End Set
    End Property

    Property Etichette(ByVal temp As Integer) As ClassiBase.IListaLabel
        Get
            Return MyState.mEtichette(temp)
        End Get
        Set(ByVal Value As ClassiBase.IListaLabel)
            MyState.mEtichette(temp) = Value
        End Set
    End Property

    ''' <summary>
    ''' Values outside 0 to 3 are ignored silently, which keeps the channel count within the three
    ''' legend panels.
    ''' </summary>
    Property NumCanali() As Integer
        Get
            Return MyState.mNumCanali
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 And Value < 4 Then
                MyState.mNumCanali = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values outside 0 to 4 are ignored silently, matching the four alarm legend panels.
    ''' </summary>
    Property NumAllarmi() As Integer
        Get
            Return MyState.mNumAllarmi
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 And Value < 5 Then
                MyState.mNumAllarmi = Value
            End If
        End Set
    End Property


    Property ScaleTop() As Integer
        Get
            Return MyState.mScaleTop
        End Get
        Set(ByVal Value As Integer)
            MyState.mScaleTop = Value
        End Set
    End Property

    Property ScaleBottom() As Integer
        Get
            Return MyState.mScaleBottom
        End Get
        Set(ByVal Value As Integer)
            MyState.mScaleBottom = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts 1 to 16 only; a valid value also turns on mZoom in the state, and any other value
    ''' leaves both unchanged.
    ''' </summary>
    Property ScaleFactor() As Integer
        Get
            Return MyState.mFattoreScala
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 And Value < 17 Then
                MyState.mFattoreScala = Value
                MyState.mZoom = True
            End If
        End Set
    End Property




    ''' <summary>
    ''' Order matters: sizes are fixed first, then copied into mGraphClass, then the scale and graph
    ''' URLs are built from them. Any exception is kept in ExMessage and the result is False.
    ''' </summary>
    Function Visualizza() As Boolean
        ' A fresh Random gives the handler URLs new cache-busting numbers on each render.
        Try
            MyRand = New Random
            Visualizza = True
            ControllaDimensioni()
            IntervalloTempo()
            DisegnaScala()
            Visualizza = VisualizzaGrafico(False)

        Catch ex As Exception
            mExMessage = ex.Message
            Visualizza = False
        End Try
    End Function

    ''' <summary>
    ''' Draws the grid and then the data onto a bitmap of the chart panel's size, stores it as PNG
    ''' bytes in Session, and points panGraph at the handler with the sizes in the query string. The
    ''' result is DisegnaGrafico's.
    ''' </summary>
    Private Function VisualizzaGrafico(ByVal Print As Boolean) As Boolean

        Dim grafico As New Bitmap(tempPanGraphWidth, tempPanGraphHeight)
        Using g As Graphics = Graphics.FromImage(grafico)

            DisegnaGriglia(g)

            VisualizzaGrafico = DisegnaGrafico(g, Print)

        End Using
        ' Graph.ashx serves this chart, and Scala.ashx the scale of the same state, from the session.
        Using ms As New IO.MemoryStream
            grafico.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            Session("RTGraph" & mPagina) = ms.ToArray()
        End Using
        grafico.Dispose()
        ' The graph state is stored after the image, under a key that also carries mPagina, for
        ' the handlers to read on a later request.
        Session("RTGraphState" & mPagina) = mGraphClass

        ' AAA takes a random number so that each render gives a different URL and the browser
        ' fetches the image again instead of reusing a cached one.
        panGraph.ImageUrl = "~/Handlers/Graph.ashx?Page=" & mPagina & "&PGH=" & tempPanGraphHeight & "&PGW=" & tempPanGraphWidth & "&PSH=" & tempPbScalaHeight & "&PSW=" & tempPbScalaWidth & "&AAA=" & MyRand.Next


        lZoom.Text = mGraphClass.PassoSec & " Sec/Pixel"

    End Function

    Private Sub DisegnaScala()
        ' The scale image is requested by the browser only after this response arrives, so at that
        ' point the session already holds the state that VisualizzaGrafico stores later in the
        ' same render.
        pbScala.ImageUrl = "~/Handlers/Scala.ashx?Page=" & mPagina & "&PGH=" & tempPanGraphHeight & "&PGW=" & tempPanGraphWidth & "&PSH=" & tempPbScalaHeight & "&PSW=" & tempPbScalaWidth & "&AAA=" & MyRand.Next
    End Sub

    Private Sub DisegnaGriglia(ByVal g As Graphics)
        ' A black chart background gets no border; any other colour gets a 1-pixel solid black
        ' border around the chart panel.
        If mGraphClass.BackColor.ToArgb = Color.Black.ToArgb Then
            panGraph.BorderStyle = BorderStyle.NotSet
            panGraph.BorderWidth = New Unit(0)
            panGraph.BorderColor = Color.White
        Else
            panGraph.BorderStyle = BorderStyle.Solid
            panGraph.BorderWidth = New Unit(1)
            panGraph.BorderColor = Color.Black
        End If

        mGraphClass.DisegnaGriglia(g)
    End Sub

    ''' <summary>
    ''' A zero Unit value means no size was set, so the defaults apply: 400x200 for the chart and
    ''' 56x230 for the scale, which match the minimums and the +30 scale offset used by the Width
    ''' and Height setters.
    ''' </summary>
    Private Sub ControllaDimensioni()

        If panGraph.Height.Value = 0 Then
            tempPanGraphHeight = 200
        Else
            ' Unit.Value is a Double; assigning it to an Integer rounds to the nearest whole
            ' pixel.
            tempPanGraphHeight = panGraph.Height.Value
        End If
        If panGraph.Width.Value = 0 Then
            tempPanGraphWidth = 400
        Else
            tempPanGraphWidth = panGraph.Width.Value
        End If
        If pbScala.Height.Value = 0 Then
            tempPbScalaHeight = 230
        Else
            tempPbScalaHeight = pbScala.Height.Value
        End If
        If pbScala.Width.Value = 0 Then
            tempPbScalaWidth = 56
        Else
            tempPbScalaWidth = pbScala.Width.Value
        End If
    End Sub

    ''' <summary>
    ''' Lays out the alarm and channel legends, draws each alarm line, then loads each channel's
    ''' data blocks for the window from SQL Server and draws them. Returns True unless the
    ''' connection or a channel fails.
    ''' </summary>
    Private Function DisegnaGrafico(ByVal g As Graphics, ByVal Print As Boolean) As Boolean
        Dim DB As New StruttureDati.cBlocco
        Dim StrFine As String
        Dim StrInizio As String

        ' The window bounds go to SQL as text in year-day-month order. The ":" in a .NET format
        ' string becomes the culture's time separator, so any "." it produces is turned back into
        ' ":".
        StrInizio = MyState.mDataInizio.ToString("yyyy-dd-MM HH:mm:ss")
        StrInizio = StrInizio.Replace(".", ":")
        StrFine = MyState.mDataFine.ToString("yyyy-dd-MM HH:mm:ss")
        StrFine = StrFine.Replace(".", ":")
        DisegnaGrafico = True

        ' Legend panels split the chart width with integer division, e.g. 400 pixels with 3 alarms
        ' gives 133 each; unused panels are hidden and set to zero width.
        Select Case MyState.mNumAllarmi
            Case 0
                pAll1.Visible = False
                pAll2.Visible = False
                pAll3.Visible = False
                pAll4.Visible = False
            Case 1
                pAll1.Visible = True
                pAll1.Width = tempPanGraphWidth
                pAll2.Visible = False
                pAll2.Width = 0
                pAll3.Visible = False
                pAll3.Width = 0
                pAll4.Visible = False
                pAll4.Width = 0
            Case 2
                pAll1.Visible = True
                pAll1.Width = tempPanGraphWidth \ 2
                pAll2.Visible = True
                pAll2.Width = tempPanGraphWidth \ 2
                pAll3.Visible = False
                pAll3.Width = 0
                pAll4.Visible = False
                pAll4.Width = 0
            Case 3
                pAll1.Visible = True
                pAll1.Width = tempPanGraphWidth \ 3
                pAll2.Visible = True
                pAll2.Width = tempPanGraphWidth \ 3
                pAll3.Visible = True
                pAll3.Width = tempPanGraphWidth \ 3
                pAll4.Visible = False
                pAll4.Width = 0
            Case 4
                pAll1.Visible = True
                pAll1.Width = tempPanGraphWidth \ 4
                pAll2.Visible = True
                pAll2.Width = tempPanGraphWidth \ 4
                pAll3.Visible = True
                pAll3.Width = tempPanGraphWidth \ 4
                pAll4.Visible = True
                pAll4.Width = tempPanGraphWidth \ 4
        End Select

        If MyState.mNumAllarmi > 0 Then

            ' Alarms are drawn before channels, so the channel blocks are painted over the alarm
            ' lines; each legend takes the colour of its alarm's pen.
            For j As Integer = 0 To MyState.mNumAllarmi - 1
                mGraphClass.DisegnaAllarme(g, j)
                Select Case j
                    Case 0
                        pAll1.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll1.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll1.Text = MyState.mAllarmi(j).Nome

                    Case 1
                        pAll2.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll2.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll2.Text = MyState.mAllarmi(j).Nome

                    Case 2
                        pAll3.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll3.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll3.Text = MyState.mAllarmi(j).Nome

                    Case 3
                        pAll4.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll4.BackColor = cGraphClass.IntToPen(MyState.mAllarmi(j).MyPen).Color
                        lAll4.Text = MyState.mAllarmi(j).Nome
                End Select
            Next

        End If

        Select Case MyState.mNumCanali
            Case 0
                pCh1.Visible = False
                pCh2.Visible = False
                pCh3.Visible = False
                ' With no channels the function returns True here without opening a database
                ' connection; the alarms are already drawn.
                Exit Function
            Case 1
                pCh1.Visible = True
                pCh1.Width = tempPanGraphWidth
                pCh2.Visible = False
                pCh2.Width = 0
                pCh3.Visible = False
                pCh3.Width = 0
            Case 2
                pCh1.Visible = True
                pCh1.Width = tempPanGraphWidth \ 2
                pCh2.Visible = True
                pCh2.Width = tempPanGraphWidth \ 2
                pCh3.Visible = False
                pCh3.Width = 0
            Case 3
                pCh1.Visible = True
                pCh1.Width = tempPanGraphWidth \ 3
                pCh2.Visible = True
                pCh2.Width = tempPanGraphWidth \ 3
                pCh3.Visible = True
                pCh3.Width = tempPanGraphWidth \ 3
        End Select
        Using MyConn As New SqlClient.SqlConnection(MyState.ConnStr)
            Try
                ' If the connection cannot be opened, the message is kept and no channel is drawn,
                ' so the channel legends keep their earlier text and colours.
                MyConn.Open()

            Catch ex As Exception
                mExMessage = ex.Message
                Return False
            End Try

            For j As Integer = 0 To MyState.mNumCanali - 1
                ' The channel's blocks that overlap the window are drawn as in WebGraphControl,
                ' and its label shows the latest value drawn. A failing channel keeps its message in
                ' ExMessage and makes the result False.
                Dim Ultimo As String = ""
                Try
                    ' Resets all 901 value slots of this channel to -10000, the marker for a
                    ' column with no value, before its blocks are drawn.
                    For x As Integer = 0 To 900
                        mGraphClass.mValues(j, x) = -10000
                    Next
                    Dim Blocchi As New DataTable
                    ' Selects blocks whose last sample (start plus sampling time times the count
                    ' minus one, in seconds) falls at or after the window start, and which start
                    ' by the window end. For example, a block starting 10:00:00 with 5 s sampling
                    ' and 13 measures ends at 10:01:00, so it is picked up for a window that
                    ' starts at 10:00:30.
                    Dim da As New SqlClient.SqlDataAdapter("Select * from dbo.Blocchi where IDCanale=@IDCanale and dateadd(second,TempoCampionamento*(NumMisure-1),TempoInizio)>=@Inizio and TempoInizio<=@Fine order by TempoInizio", MyConn)
                    ' Appending "" turns a Nothing name into an empty string, so the parameter
                    ' always has a value.
                    da.SelectCommand.Parameters.AddWithValue("@IDCanale", MyState.mCanali(j).Nome & "")
                    da.SelectCommand.Parameters.AddWithValue("@Inizio", StrInizio)
                    da.SelectCommand.Parameters.AddWithValue("@Fine", StrFine)
                    da.Fill(Blocchi)
                    ' A single cBlocco is reused: its fields are overwritten for each row before
                    ' DisegnaBlocco draws it.
                    For Each Row As DataRow In Blocchi.Rows
                        DB.InizioMisure = Row("TempoInizio")
                        DB.NumeroMisureSenzaRedim = Row("NumMisure")
                        DB.TempoCampionamento = Row("TempoCampionamento")
                        DB.NumeroBlocco = Row("NumBlocco")
                        mGraphClass.DisegnaBlocco(g, MyConn, DB, j)
                    Next
                    ' Keeps the value of the rightmost column that received data, which the legend
                    ' shows as the latest value; it stays empty when nothing was drawn.
                    For x As Integer = 0 To 900
                        If mGraphClass.mValues(j, x) > -10000 Then Ultimo = mGraphClass.mValues(j, x).ToString
                    Next
                Catch ex As Exception
                    mExMessage = ex.Message
                    ' A failure on one channel does not stop the others; its legend is still set,
                    ' showing an empty latest value.
                    DisegnaGrafico = False
                End Try

                Select Case j
                    Case 0

                        pCh1.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        pCh1.ToolTip = MyState.mCanali(j).Descrizione
                        lCh1.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lCh1.ToolTip = MyState.mCanali(j).Descrizione
                        ' In print mode the latest-value label is hidden, but the name and unit
                        ' labels stay.
                        If Print Then
                            lCh1.Visible = False
                        Else
                            lCh1.Visible = True
                        End If
                        lNameCh1.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lNameCh1.ToolTip = MyState.mCanali(j).Descrizione
                        lUnitCh1.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lUnitCh1.ToolTip = MyState.mCanali(j).Descrizione

                        lNameCh1.Text = MyState.mCanali(j).Nome
                        lCh1.Text = Ultimo
                        lUnitCh1.Text = MyState.mCanali(j).Unita

                    Case 1
                        pCh2.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        pCh2.ToolTip = MyState.mCanali(j).Descrizione
                        lCh2.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lCh2.ToolTip = MyState.mCanali(j).Descrizione
                        If Print Then
                            lCh2.Visible = False
                        Else
                            lCh2.Visible = True
                        End If
                        lNameCh2.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lNameCh2.ToolTip = MyState.mCanali(j).Descrizione
                        lUnitCh2.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lUnitCh2.ToolTip = MyState.mCanali(j).Descrizione

                        lNameCh2.Text = MyState.mCanali(j).Nome
                        lCh2.Text = Ultimo
                        lUnitCh2.Text = MyState.mCanali(j).Unita

                    Case 2
                        pCh3.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        pCh3.ToolTip = MyState.mCanali(j).Descrizione
                        lCh3.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lCh3.ToolTip = MyState.mCanali(j).Descrizione
                        If Print Then
                            lCh3.Visible = False
                        Else
                            lCh3.Visible = True
                        End If
                        lNameCh3.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lNameCh3.ToolTip = MyState.mCanali(j).Descrizione
                        lUnitCh3.BackColor = cGraphClass.IntToPen(MyState.mCanali(j).MyPen).Color
                        lUnitCh3.ToolTip = MyState.mCanali(j).Descrizione

                        lNameCh3.Text = MyState.mCanali(j).Nome
                        lCh3.Text = Ultimo
                        lUnitCh3.Text = MyState.mCanali(j).Unita
                End Select
            Next
        End Using
    End Function

    ''' <summary>
    ''' Copies the sizes from ControllaDimensioni into mGraphClass, so it must run after that and
    ''' before any drawing.
    ''' </summary>
    Private Sub IntervalloTempo()
        mGraphClass.Inizio = 8

        mGraphClass.PbScalaHeight = tempPbScalaHeight
        mGraphClass.PbScalaWidth = tempPbScalaWidth
        mGraphClass.PanGraphHeight = tempPanGraphHeight
        mGraphClass.PanGraphWidth = tempPanGraphWidth
    End Sub
#End Region

    Sub PubCaricaStato()
    End Sub

    ''' <summary>
    ''' Page.Master is cast to MasterMain; Page_Load depends on it for the global connection
    ''' strings, date format and user.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        MyMaster = Page.Master


    End Sub

    ''' <summary>
    ''' Loads both configurations, then sets DateFormat before ConnectionString and ScalaEtichette
    ''' because the DateFormat setter replaces the state. CaricaPagina normally renders; if it left
    ''' early because the page is not configured, mLoad is still False and the control renders here
    ''' with the current state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ConfPagine.ConnectionString = MyMaster.MyGlobal.gConnStrConf

            ConfPagine.CaricaDati()


            ListaIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
            ListaIngressi.CaricaDati()

            DateFormat = MyMaster.MyGlobal.mDateFormat
            ConnectionString = MyMaster.MyGlobal.gConnStr

            ScalaEtichette = True

            CaricaPagina()
            If Not mLoad Then
                Visualizza()
            End If

        Catch ex As Exception
            mExMessage = ex.Message

        End Try

    End Sub


    ''' <summary>
    ''' Builds the drawing state from the configured page. Visible channels and alarms are packed
    ''' into the lowest state indices, the scale limits and zoom are set, and the control renders.
    ''' It leaves without rendering when mPagina is not a configured page.
    ''' </summary>
    Public Sub CaricaPagina()
        Dim TempCanInserti As Integer = 0
        Dim TempPenInserti As Boolean = False
        ' Starts high so that the first included channel's sampling time always replaces it; it
        ' ends as the smallest sampling time of the included channels.
        Dim TempMinTc As Integer = 100000
        Dim tc As Integer
        Dim tempscale As Integer
        Dim tempstring As String

        mLoad = False

        PubCaricaStato()

        If Not ConfPagine.Tipi.Contains(mPagina) Then Exit Sub

        mMyPag = CType(ConfPagine.Tipi(mPagina), ConfigurazioneCanali.cPaginaTrend)
        mMyNumCanali = 0

        For I As Integer = 0 To 2
            Canale(I) = New WindowsControlLibrary1.CtlState.Canale

            ' Slots set to mNessuno, or naming inputs missing from ListaIngressi, are skipped.
            If mMyPag.IDIngresso(I) <> mNessuno Then

                TempPenInserti = False
                'carica dati canale
                If ListaIngressi.Tipi.Contains(mMyPag.IDIngresso(I)) Then
                    ''serve per vedere se il canale è visibile
                    Dim MyIngr As ConfigurazioneCanali.cIngresso
                    MyIngr = CType(ListaIngressi.Tipi(mMyPag.IDIngresso(I)), ConfigurazioneCanali.cIngresso)
                    ' When group checks are on, an input is included only if the current user
                    ' belongs to one of its groups; otherwise every configured input is included.
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIngr.Gruppi) Then
                            TempPenInserti = True
                        Else
                            TempPenInserti = False
                        End If
                    Else
                        TempPenInserti = True
                    End If

                    If TempPenInserti Then
                        Canale(I).Nome = mMyPag.IDIngresso(I)
                        Canale(I).MyPen = cGraphClass.PenToInt(mMyPag.IntToPen(mMyPag.Colore(I)))
                        Canale(I).Descrizione = MyIngr.Descrizione
                        Canale(I).Unita = MyIngr.UM

                        tc = MyIngr.TempoCampionamento
                        If tc < TempMinTc Then
                            TempMinTc = tc
                        End If
                        ' Packing example: slot 0 empty, slot 1 allowed, slot 2 denied gives
                        ' TempCanInserti 1, so slot 1 goes to state index 0 with its labels in
                        ' Etichette(0).
                        TempCanInserti = TempCanInserti + 1
                        Etichette(TempCanInserti - 1) = MyIngr.ListaEtichette




                        Me.Canali(TempCanInserti - 1) = Canale(I)
                    End If
                End If
            End If
        Next

        mMyNumCanali = TempCanInserti

        Dim TempAllarmi As Integer = 0
        For I As Integer = 0 To 3
            Allarme(I) = New WindowsControlLibrary1.CtlState.Allarme
            ' AllarmeIndex is 1-based: 0 means no alarm, and n reads the input's alarm and set
            ' point at position n-1.
            If (mMyPag.AllarmeIng(I) <> mNessuno) And (mMyPag.AllarmeIndex(I) > 0) Then
                TempPenInserti = False
                'carica dati canale
                If ListaIngressi.Tipi.Contains(mMyPag.AllarmeIng(I)) Then
                    ''serve per vedere se il canale è visibile
                    Dim MyIngr As ConfigurazioneCanali.cIngresso
                    MyIngr = CType(ListaIngressi.Tipi(mMyPag.AllarmeIng(I)), ConfigurazioneCanali.cIngresso)
                    If MyMaster.MyGlobal.gAbGruppi Then
                        If MyMaster.MyGlobal.gUtente.AppartieneForza(MyIngr.Gruppi) Then
                            TempPenInserti = True
                        Else
                            TempPenInserti = False
                        End If
                    Else
                        TempPenInserti = True
                    End If
                    If TempPenInserti Then

                        If ListaIngressi.Tipi.Contains(mMyPag.AllarmeIng(I)) Then
                            Dim MyIngr2 As ConfigurazioneCanali.cIngresso

                            MyIngr2 = CType(ListaIngressi.Tipi(mMyPag.AllarmeIng(I)), ConfigurazioneCanali.cIngresso)
                            ' Alarm types NONE and Errore_Com have no set-point line and are left
                            ' out; the name becomes the type text, the set point and the input id.
                            If (MyIngr2.Allarme(mMyPag.AllarmeIndex(I) - 1) <> ConfigurazioneCanali.cIngresso.TIPO_ALLARME.NONE) And (MyIngr2.Allarme(mMyPag.AllarmeIndex(I) - 1) <> ConfigurazioneCanali.cIngresso.TIPO_ALLARME.Errore_Com) Then

                                Allarme(I).Valore = MyIngr2.SetPoint(mMyPag.AllarmeIndex(I) - 1)
                                tempstring = ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(MyIngr2.Allarme(mMyPag.AllarmeIndex(I) - 1)) & " " & Allarme(I).Valore & " " & mMyPag.AllarmeIng(I)
                                Allarme(I).Nome = tempstring
                                ' Unlike the channels, the alarm's configured colour is stored as
                                ' the pen value without going through PenToInt.
                                Allarme(I).MyPen = mMyPag.AllarmeColore(I)
                                Allarme(I).Descrizione = tempstring
                                TempAllarmi += 1
                                Allarmi(TempAllarmi - 1) = Allarme(I)
                            End If

                        End If
                    End If
                End If
            End If
        Next

        NumAllarmi = TempAllarmi


        ScaleTop = mMyPag.LimiteAlto
        ScaleBottom = mMyPag.LimiteBasso

        ' Set after the channel loop, which has written the channels into the state at indices 0
        ' to TempCanInserti-1.
        NumCanali = TempCanInserti

        ' A positive configured zoom is used as it stands; ScaleFactor ignores values above 16.
        If mMyPag.Zoom > 0 Then
            ScaleFactor = mMyPag.Zoom
        Else
            tempscale = 1
            ' Otherwise the largest scale step is picked, scanning mRappSecPix from index 15 down
            ' to 0, at which a fifth of the smallest sampling time (integer division) reaches the
            ' table entry. Index k gives scale k+1, e.g. a match first at index 3 gives 4, and no
            ' match keeps 1.
            For i As Integer = 1 To 16
                If (TempMinTc \ 5) >= cGraphClass.mRappSecPix(16 - i) Then

                    tempscale = 16 - i + 1
                    Exit For
                End If
            Next

            ScaleFactor = tempscale
        End If

        ' Renders with the state just built; mLoad then tells Page_Load not to render a second
        ' time.
        Visualizza()
        mLoad = True
    End Sub

#Region "Metodi esposti dal Custom Control"

    <WebBrowsable()> _
    <Personalizable()> _
    Public Overloads Property Width() As System.Web.UI.WebControls.Unit
        Get
            Try
                ' Returns the chart panel's width, not mWidth; exceptions are swallowed, leaving
                ' the default Unit.
                Width = panGraph.Width
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)

            Try
                ' Pixel widths below 400 are raised to 400; widths in other unit types are kept as
                ' given. Exceptions are swallowed.
                If Value.Value() < 400 And Value.Type = UnitType.Pixel Then
                    mWidth = New Unit(400)
                Else
                    mWidth = Value
                End If
                panGraph.Width = mWidth

            Catch ex As Exception

            End Try
        End Set
    End Property

    <WebBrowsable()> _
    <Personalizable()> _
    Public Overloads Property Height() As System.Web.UI.WebControls.Unit
        Get
            Try
                Height = panGraph.Height
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As System.Web.UI.WebControls.Unit)

            Try
                ' Pixel heights below 200 are raised to 200, and the scale is made 30 taller than
                ' the chart, e.g. 150px gives a 200 chart and a 230 scale.
                If Value.Value() < 200 And Value.Type = UnitType.Pixel Then
                    mHeight = New Unit(200)
                Else
                    mHeight = Value
                End If
                panGraph.Height = mHeight
                pbScala.Height = New Unit(mHeight.Value() + 30)
            Catch ex As Exception

            End Try
        End Set
    End Property

#End Region

    Protected Sub MyMaster_TickTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyMaster.TickTimer
        ' Refreshes only the update panel on each master timer tick.
        UpdatePanel1.Update()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' The section name is used exactly as written; lData is translated only when that section
        ' exists, and the current text is passed to the lookup as well.
        If Lang.SetSection("WebGrapgControl") Then
            lData.Text = Lang.CercaVoce("lData", lData.Text)
        End If

    End Sub

End Class
