' Draws a trend chart for up to three measurement channels with up to four alarm bars into PNG
' images, and exposes paging and zoom on the time axis. The public entry points (Visualizza,
' VisualizzaIntervallo, NextPage, PreviousPage, ZoomIn, ZoomOut) work the same way: size the
' images, let cGraphClass compute the time window and draw the scale and grid, then pull sample
' blocks per channel from dbo.Blocchi. Those blocks are handed to cGraphClass.DisegnaBlocco, and
' the filled value grid is sent to the GraphScript control. All chart settings live in one
' CtlState object that is shared with cGraphClass through its Stato property. That state is
' written to ViewState after each render and must be reloaded with CaricaStato on a postback
' before any paging or zoom. Esporta runs a separate joined query that merges the channels row by
' row into a Crystal report and streams it to the response.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports WindowsControlLibrary1
Imports WindowsControlLibrary1.CtlState
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System

''' <summary>
''' User control that keeps its chart settings in a CtlState shared with a cGraphClass instance, and
''' implements ILanguage so its report and label texts can be replaced at run time.
''' </summary>
Public Class WebGraphControl
    Inherits System.Web.UI.UserControl
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Each of the three channels has a panel (pChN) holding a name label, a current-value label
    ''' (lChN) and a unit label; DisegnaGrafico sets their widths, colours and texts.
    ''' </summary>
    Protected WithEvents lNameCh1 As System.Web.UI.WebControls.Label
    Protected WithEvents lCh1 As System.Web.UI.WebControls.Label
    Protected WithEvents lUnitCh1 As System.Web.UI.WebControls.Label
    Protected WithEvents pCh1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lNameCh2 As System.Web.UI.WebControls.Label
    Protected WithEvents lCh2 As System.Web.UI.WebControls.Label
    Protected WithEvents lUnitCh2 As System.Web.UI.WebControls.Label
    Protected WithEvents pCh2 As System.Web.UI.WebControls.Panel
    Protected WithEvents lNameCh3 As System.Web.UI.WebControls.Label
    Protected WithEvents lCh3 As System.Web.UI.WebControls.Label
    Protected WithEvents lUnitCh3 As System.Web.UI.WebControls.Label
    Protected WithEvents pCh3 As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' pbScala holds the vertical scale image and panGraph the plot image; their Height and Width,
    ''' if set, decide the bitmap sizes in ControllaDimensioni.
    ''' </summary>
    Protected WithEvents pbScala As System.Web.UI.WebControls.Image
    Protected WithEvents panGraph As System.Web.UI.WebControls.Image
    Protected WithEvents lData As System.Web.UI.WebControls.Label
    Protected WithEvents lZoom As System.Web.UI.WebControls.Label
    Protected WithEvents lFitt As System.Web.UI.WebControls.Label
    Protected WithEvents lAll1 As System.Web.UI.WebControls.Label
    Protected WithEvents pAll1 As System.Web.UI.WebControls.Panel
    Protected WithEvents lAll2 As System.Web.UI.WebControls.Label
    Protected WithEvents pAll2 As System.Web.UI.WebControls.Panel
    Protected WithEvents lAll3 As System.Web.UI.WebControls.Label
    Protected WithEvents pAll3 As System.Web.UI.WebControls.Panel
    Protected WithEvents lAll4 As System.Web.UI.WebControls.Label
    Protected WithEvents pAll4 As System.Web.UI.WebControls.Panel
    Protected WithEvents MyPanel As System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Client-side script control; it receives the plot's client ID, the value label IDs, the
    ''' semicolon-separated values per channel, the zoom step and the range start so the browser can
    ''' show values under the cursor.
    ''' </summary>
    Protected WithEvents GraphScript As WebClasses.MyASP.MyControl.GraphCtl


#Region " Web Form Designer Generated Code "

    Private sm As ScriptManager

    ''' <summary>
    ''' One entry of ListaMisure, pairing an address and channel number with a display name.
    ''' </summary>
    Public Structure Lista_Misure
        Public Indirizzo As String
        Public Canale As Integer
        'Per l'etichettatura valori x cliente
        Public Nome As String
    End Structure

    ''' <summary>
    ''' Moves the window forward by its own width: the new range starts where the current one ends.
    ''' Example: mDataInizio 10:00 and mDataFine 11:00 give 3600 s, so the new range is 11:00 to
    ''' 12:00. CaricaStato must come first so the dates come from the previous postback and not from
    ''' defaults.
    ''' </summary>
    Public Sub NextPage()
        CaricaStato()
        MyState.mDataInizioUt = MyState.mDataFine
        MyState.mDataFineUt = MyState.mDataInizioUt.AddSeconds(DateDiff(DateInterval.Second, MyState.mDataInizio, MyState.mDataFine))
        MyState.mZoom = False
        Visualizza()
    End Sub

    ''' <summary>
    ''' Mirror of NextPage. DateDiff(mDataFine, mDataInizio) is negative, so with a range of 10:00
    ''' to 11:00 it yields -3600 s and the new range is 09:00 to 10:00. mZoom is cleared in both
    ''' cases so the redraw uses the new range rather than a zoomed view.
    ''' </summary>
    Public Sub PreviousPage()
        CaricaStato()
        MyState.mDataFineUt = MyState.mDataInizio
        MyState.mDataInizioUt = MyState.mDataFineUt.AddSeconds(DateDiff(DateInterval.Second, MyState.mDataFine, MyState.mDataInizio))
        MyState.mZoom = False
        Visualizza()
    End Sub


#End Region
    ''' <summary>
    ''' cGraphClass does the actual drawing and owns the CtlState; MyState below is taken from it at
    ''' construction, so the two must stay linked whenever either is replaced.
    ''' </summary>
    Private mGraphClass As New WindowsControlLibrary1.cGraphClass
    Private MyState As CtlState = mGraphClass.Stato
    ''' <summary>
    ''' Default plot size in pixels; ControllaDimensioni uses the same 900 x 400 when panGraph has
    ''' no size set.
    ''' </summary>
    Private mGraphWidth As Integer = 900
    Private mGraphHeight As Integer = 400
    ''' <summary>
    ''' Culture short date pattern with a two-digit year, e.g. "dd/MM/yyyy" becomes "dd/MM/yy"; it
    ''' is used for every date shown in labels, script and report rows.
    ''' </summary>
    Private mDateFormat As String = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mTimeSeparator As String = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator
    ''' <summary>
    ''' Format yields text that is converted back to DateTime, so the value carries no fraction of a
    ''' second.
    ''' </summary>
    Private mMaxData As DateTime = Format(Now, mDateFormat & " HH:mm:ss")
    Private mMinData As DateTime = Format(Now.AddHours(-1), mDateFormat & " HH:mm:ss")
    ''' <summary>
    ''' Cleared whenever the channel list or channel count changes.
    ''' </summary>
    Private mMaxMinDataDone As Boolean = True
    Private mExMessage As String
    Private mFirstTime As Boolean = True
    Public ListaMisure() As Lista_Misure 'Contiene l'elenco delle misure da visualizzare
    Private tempPanGraphWidth As Integer
    Private tempPbScalaWidth As Integer
    Private tempPanGraphHeight As Integer
    Private tempPbScalaHeight As Integer
    Private mUM As String
    Private MyRep As ReportDocument
    Private MyInt As Integer = 0
    ''' <summary>
    ''' Rows for the text export path, one record per time slot holding up to three channel
    ''' readings; filled by PopolaCollection and cleared after Esporta.
    ''' </summary>
    Private mExpData As List(Of WindowsControlLibrary1.cRecRep) 'Array su cui salvare tutti i Record da esportare
    ''' <summary>
    ''' Same layout as mExpData but with Single values; used only for the Excel export.
    ''' </summary>
    Private mExpDataInt As List(Of WindowsControlLibrary1.cRecRepInt)
    Private mExCanali As Collection
    'Stringhe per il multilinguaggio
    Private mTempo1 As String = "'Data/Ora Trend 1'"
    Private mTempo2 As String = "'Data/Ora Trend 2'"
    Private mTempo3 As String = "'Data/Ora Trend 3'"
    Private mValore1 As String = "'Valore Trend 1'"
    Private mValore2 As String = "'Valore Trend 2'"
    Private mValore3 As String = "'Valore Trend 3'"
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mUserRep As String = "UTENTE: "


    ''' <summary>
    ''' Typed access to the ASP.NET profile and application objects of the current request.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

#Region " Property del Control "
    ''' <summary>
    ''' Last error text captured by rendering or export; callers read it after a method returns
    ''' False or an export does nothing.
    ''' </summary>
    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property
    ''' <summary>
    ''' Setting this creates a new cGraphClass and relinks MyState to its fresh state, discarding
    ''' the connection string, channels, alarms and dates set so far. It must therefore be set
    ''' before all other chart properties. VisualizzaGrafico also reloads mDateFormat from the
    ''' current culture after each render.
    ''' </summary>
    Public Property DateFormat() As String
        Get
            Return mDateFormat
        End Get
        Set(ByVal Value As String)
            mDateFormat = Value
            'Modifica le date minime e massime così da poterle confrontare più facilmente
            mMaxData = Format(Now, mDateFormat & " HH:mm:ss")
            mMinData = Format(Now.AddHours(-1), mDateFormat & " HH:mm:ss")
            'Crea oggetto tipo Cartesiano
            mGraphClass = New WindowsControlLibrary1.cGraphClass
            'Connette l'oggetto lo stato
            MyState = mGraphClass.Stato
        End Set
    End Property

    ''' <summary>
    ''' Connection string kept in CtlState, so it travels with the state through ViewState.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.MyState.ConnStr
        End Get
        Set(ByVal value As String)
            Me.MyState.ConnStr = value
        End Set
    End Property


    Public Property DataInizio() As DateTime
        Get
            Return Me.MyState.mDataInizio
        End Get
        Set(ByVal value As DateTime)
            Me.MyState.mDataInizio = value
        End Set

    End Property

    Public Property DataFine() As DateTime
        Get
            Return Me.MyState.mDataFine
        End Get
        Set(ByVal value As DateTime)
            Me.MyState.mDataFine = value
        End Set
    End Property

    ''' <summary>
    ''' Stored both on cGraphClass and as an ARGB integer in the state; the integer form is what
    ''' SalvaStato and CaricaStato round-trip between postbacks.
    ''' </summary>
    Public Property Sfondo() As System.Drawing.Color
        Get
            Return Me.mGraphClass.BackColor

        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.mGraphClass.BackColor = value
            ' A Color is kept as ToArgb so CaricaStato can rebuild it with Color.FromArgb.
            Me.MyState.mBackColor = value.ToArgb
        End Set
    End Property

    Public Property ScalaEtichette() As Boolean
        Get
            Return Me.MyState.mScalaEtichette
        End Get
        Set(ByVal value As Boolean)
            Me.MyState.mScalaEtichette = value
        End Set
    End Property

    Public Property ValoriEtichette() As Boolean
        Get
            Return Me.MyState.mValoriEtichette
        End Get
        Set(ByVal value As Boolean)
            Me.MyState.mValoriEtichette = value
        End Set
    End Property

    Public Property ReportEtichette() As Boolean
        Get
            Return Me.MyState.mReportEtichette
        End Get
        Set(ByVal value As Boolean)
            Me.MyState.mReportEtichette = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property over the channel array; indexes 0 to 2 are the ones DisegnaGrafico
    ''' and the export read.
    ''' </summary>
    Default Public Property Canali(ByVal temp As Integer) As CtlState.Canale
        Get
            Return Me.MyState.mCanali(temp)
        End Get
        Set(ByVal value As CtlState.Canale)
            Me.MyState.mCanali(temp) = value
            Me.mMaxMinDataDone = False
        End Set
    End Property

    Public Property Allarmi(ByVal temp As Integer) As CtlState.Allarme
        Get
            Return Me.MyState.mAllarmi(temp)
        End Get
        Set(ByVal value As CtlState.Allarme)
            Me.MyState.mAllarmi(temp) = value
        End Set
    End Property

    Public Property Etichette(ByVal temp As Integer) As ClassiBase.IListaLabel
        Get
            Return Me.MyState.mEtichette(temp)
        End Get
        Set(ByVal value As ClassiBase.IListaLabel)
            Me.MyState.mEtichette(temp) = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0 to 3 channels; any other value is ignored without error, leaving the previous
    ''' count.
    ''' </summary>
    Public Property NumCanali() As Integer
        Get
            Return Me.MyState.mNumCanali
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 And Value < 4 Then
                Me.MyState.mNumCanali = Value
                Me.mMaxMinDataDone = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0 to 4 alarms; values outside that range are ignored, matching the four alarm panels
    ''' laid out in DisegnaGrafico.
    ''' </summary>
    Public Property NumAllarmi() As Integer
        Get
            Return Me.MyState.mNumAllarmi
        End Get
        Set(ByVal Value As Integer)
            If Value >= 0 And Value < 5 Then
                Me.MyState.mNumAllarmi = Value
            End If
        End Set
    End Property

    Public Property ScaleTop() As Integer
        Get
            Return Me.MyState.mScaleTop
        End Get
        Set(ByVal value As Integer)
            Me.MyState.mScaleTop = value
        End Set
    End Property

    Public Property ScaleBottom() As Integer
        Get
            Return Me.MyState.mScaleBottom
        End Get
        Set(ByVal value As Integer)
            Me.MyState.mScaleBottom = value
        End Set
    End Property

    ''' <summary>
    ''' Zoom level from 1 to 16 (the same bounds ZoomIn and ZoomOut keep); a valid value also sets
    ''' mZoom so the next render uses the zoomed view.
    ''' </summary>
    Public Property ScaleFactor() As Integer
        Get
            Return Me.MyState.mFattoreScala
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 And Value < 17 Then
                Me.MyState.mFattoreScala = Value
                Me.MyState.mZoom = True
            End If
        End Set
    End Property

    Public Property DataFineUt() As DateTime
        Get
            Return Me.MyState.mDataFineUt
        End Get
        Set(ByVal Value As DateTime)
            Me.MyState.mDataFineUt = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Shows an explicit range chosen by the caller. Both dates round-trip through text in
    ''' mDateFormat plus HH:mm:ss, which drops fractions of a second. mZoom is cleared so the redraw
    ''' starts unzoomed, and no CaricaStato is called, so it acts on the state already held in this
    ''' request.
    ''' </summary>
    Public Sub VisualizzaIntervallo(ByVal Inizio As DateTime, _
                                    ByVal Fine As DateTime)
        'Richiamata da grafico storico, permette di visualizzare un intervallo
        'indipendentemente dalla scalatura, viene selezionato un nuovo range e grafico ripartirà da zoom 
        'uguale a 1 da cui si farà zoom
        MyState.mDataFineUt = Format(Fine, mDateFormat & " HH:mm:ss")
        MyState.mDataInizioUt = Format(Inizio, mDateFormat & " HH:mm:ss")
        Me.MyState.mZoom = False
        Visualizza()
    End Sub

    ''' <summary>
    ''' Full redraw. The order matters: dimensions first, because the temp sizes start at 0 and a
    ''' zero-sized Bitmap throws ArgumentException. Then the time window, because the scale and plot
    ''' are drawn from it. Then scale, then plot, where VisualizzaGrafico saves the state. Returns
    ''' False if the database could not be read.
    ''' </summary>
    Public Function Visualizza() As Boolean
        Dim tempOk As Boolean = True

        ControllaDimensioni() 'Verifica che l'utente non abbia modificato le dimensioni cliente
        Me.IntervalloTempo()
        Me.DisegnaScala()

        tempOk = Me.VisualizzaGrafico(False)
        Return tempOk
    End Function

#Region " Rendering "

    ''' <summary>
    ''' Gives the script control the client-side IDs of the plot image, value labels and date label.
    ''' IndOr and IndVer are fixed element IDs, the same ones BuildScriptCode colours.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)

        Me.GraphScript.PanelID = panGraph.ClientID
        Me.GraphScript.Ch1Id = lCh1.ClientID
        Me.GraphScript.Ch2Id = lCh2.ClientID
        Me.GraphScript.Ch3Id = lCh3.ClientID
        Me.GraphScript.IndOrId = "IndOr"
        Me.GraphScript.IndVerId = "IndVer"
        Me.GraphScript.LabDataId = lData.ClientID

        MyBase.OnPreRender(e)
    End Sub

#End Region

    ''' <summary>
    ''' Draws grid and curves on a bitmap the size of panGraph and saves it as a PNG under ~/Images
    ''' with a GUID name. A new URL on each render means the browser cannot reuse an older cached
    ''' image, and concurrent requests do not overwrite each other's files. Print hides the value
    ''' labels. Returns DisegnaGrafico's result.
    ''' </summary>
    Private Function VisualizzaGrafico(ByVal Print As Boolean) As Boolean
        Dim tempBm As Bitmap = New Bitmap(Me.tempPanGraphWidth, Me.tempPanGraphHeight)
        Dim tempOk As Boolean

        Using g As Graphics = Graphics.FromImage(tempBm)

            'Griglia
            Me.DisegnaGriglia(g)

            'Grafico
            tempOk = Me.DisegnaGrafico(g, Print)

            'Salva il grafico come immagine temporanea in una dir publica
            Dim ri As String = Guid.NewGuid.ToString("N")
            Dim FileName As String = Server.MapPath("~/Images/MyGraph" & CStr(ri) & ".png")
            tempBm.Save(FileName, ImageFormat.Png)
            Me.panGraph.ImageUrl = "~/Images/MyGraph" & CStr(ri) & ".png"

            'OBBLIGATORIO. Pulisce tutto
            tempBm.Dispose()

        End Using

        ' PassoSec is the seconds per pixel computed by cGraphClass for the current window, e.g. a
        ' one-hour range over 900 pixels is shown as its step per pixel.
        Me.lZoom.Text = CStr(Me.mGraphClass.PassoSec) & " Sec/Pixel"
        ' Resets the date format and separator from the current culture so the script receives the
        ' culture's values even if DateFormat was changed.
        mDateFormat = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
        mTimeSeparator = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator

        Me.GraphScript.Zoom = Me.mGraphClass.PassoSec.ToString
        ' The range start goes to the script in a fixed culture-independent form, e.g. 2:05:09 PM
        ' on the 3rd of a month becomes ...0314050 9-free digits as yyyyMMddHHmmss.
        Me.GraphScript.Inizio = Format(Me.MyState.mDataInizio, "yyyyMMddHHmmss")
        Me.GraphScript.Format = mDateFormat
        Me.GraphScript.TimeSeparator = mTimeSeparator


        ' Must run after drawing, since DisegnaGrafico updates channel units in the state and
        ' cGraphClass may change the window; the ViewState copy is what the next postback reloads.
        Me.SalvaStato()
        Return tempOk
    End Function

    ''' <summary>
    ''' Renders the vertical scale image. It pushes the same origin (8) and sizes to cGraphClass as
    ''' IntervalloTempo, because DisegnaScala may be called from ZoomIn and ZoomOut without
    ''' IntervalloTempo running first.
    ''' </summary>
    Private Sub DisegnaScala()

        Dim tempBm As Bitmap = New Bitmap(tempPbScalaWidth, Me.tempPbScalaHeight)

        Using g As Graphics = Graphics.FromImage(tempBm)

            'Carica le globali nella classe del Grafico x che deve disegnare
            Me.mGraphClass.Inizio = 8
            Me.mGraphClass.PbScalaHeight = tempPbScalaHeight
            Me.mGraphClass.PbScalaWidth = tempPbScalaWidth
            Me.mGraphClass.PanGraphHeight = Me.tempPanGraphHeight
            Me.mGraphClass.PanGraphWidth = Me.tempPanGraphWidth

            g.Clear(Color.White)
            ' The white clear gives the scale a fixed background regardless of the chart's Sfondo
            ' colour.
            Me.mGraphClass.DisegnaScala(g)

            'Salva il grafico come immagine temporanea in una dir publica
            Dim ri As String = Guid.NewGuid.ToString("N")
            Dim FileName As String = Server.MapPath("~/Images/MyScala" & CStr(ri) & ".png")
            tempBm.Save(FileName, ImageFormat.Png)
            Me.pbScala.ImageUrl = "~/Images/MyScala" & CStr(ri) & ".png"

            'OBBLIGATORIO. Pulisce tutto
            tempBm.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Returns two lines of JavaScript that set the background of the IndOr and IndVer elements to
    ''' the given colour text.
    ''' </summary>
    Private Function BuildScriptCode(ByVal Color As String) As String
        Dim tempCode As New System.Text.StringBuilder
        'Salva le variabili pubbliche nella session di .Net così da renderle disponibili alla pagina
        tempCode.AppendLine("document.getElementById(""IndOr"").style.backgroundColor='" & Color & "';")
        tempCode.AppendLine("document.getElementById(""IndVer"").style.backgroundColor='" & Color & "';")
        Return tempCode.ToString
    End Function


    ''' <summary>
    ''' Picks the frame and the script colour for contrast. On a pure black background (ARGB
    ''' compare) it removes the border and hands white to the script; on any other background it
    ''' draws a 1-pixel black border and hands black. Then cGraphClass draws the grid lines.
    ''' </summary>
    Private Sub DisegnaGriglia(ByVal g As Graphics)
        'Aggiorn l'estetica del grafico
        If mGraphClass.BackColor.ToArgb = Color.Black.ToArgb Then
            panGraph.BorderStyle = BorderStyle.NotSet
            panGraph.BorderWidth = 0
            panGraph.BorderColor = Color.White
            GraphScript.BackCol = "#ffffff"
        Else
            panGraph.BorderStyle = BorderStyle.Solid
            panGraph.BorderWidth = 1
            panGraph.BorderColor = Color.Black
            GraphScript.BackCol = "#000000"
        End If
        mGraphClass.DisegnaGriglia(g)
    End Sub

    ''' <summary>
    ''' Resolves bitmap sizes from the image controls, using 400 x 900 for the plot and 460 x 56 for
    ''' the scale when a dimension is unset (Value 0). Unit.Value is a Double and is narrowed to
    ''' Integer here.
    ''' </summary>
    Private Sub ControllaDimensioni()
        If Me.panGraph.Height.Value = 0 Then
            Me.tempPanGraphHeight = 400
        Else
            Me.tempPanGraphHeight = Me.panGraph.Height.Value
        End If
        If Me.panGraph.Width.Value = 0 Then
            Me.tempPanGraphWidth = 900
        Else
            Me.tempPanGraphWidth = Me.panGraph.Width.Value
        End If

        If Me.pbScala.Height.Value = 0 Then
            Me.tempPbScalaHeight = 460
        Else
            Me.tempPbScalaHeight = Me.pbScala.Height.Value
        End If
        If Me.pbScala.Width.Value = 0 Then
            Me.tempPbScalaWidth = 56
        Else
            Me.tempPbScalaWidth = Me.pbScala.Width.Value
        End If
    End Sub

#Region " Carica Salva Stato della classe "

    ''' <summary>
    ''' Restores the state saved under ViewState key CtlState. The object is stored directly, so
    ''' CtlState has to be serializable for ViewState. With no saved state (first request) the
    ''' current defaults stay.
    ''' </summary>
    Private Sub CaricaStato()
        Dim o As Object = ViewState("CtlState")
        If Not o Is Nothing Then
            'Alimenta la classe dei valori salvati
            MyState = CType(o, CtlState)
            ' Relinking is required: cGraphClass draws from its own Stato, so without this it
            ' would keep drawing from the state created at construction.
            mGraphClass.Stato = MyState
        End If
        ' Runs even when nothing was restored, so the colour always follows mBackColor.
        Me.mGraphClass.BackColor = Color.FromArgb(Me.MyState.mBackColor)
    End Sub

    ''' <summary>
    ''' Copies the current colour into the state before storing it, so a BackColor change made
    ''' directly on cGraphClass also survives.
    ''' </summary>
    Private Sub SalvaStato()
        Me.MyState.mBackColor = Me.mGraphClass.BackColor.ToArgb
        ViewState("CtlState") = MyState
    End Sub

#End Region

    ''' <summary>
    ''' Lays out the alarm and channel panels, then for each channel loads overlapping blocks from
    ''' dbo.Blocchi and lets cGraphClass draw them. cGraphClass fills mValues with one reading per
    ''' pixel step, which is then serialised for the script. A connection failure returns False at
    ''' once. A failure inside one channel sets False and records the message but still styles that
    ''' channel and moves on to the next.
    ''' </summary>
    Private Function DisegnaGrafico(ByVal g As Graphics, ByVal Print As Boolean) As Boolean
        'Prelevo i dati dal database
        Dim tempInt As Integer
        Dim Blocco As New StruttureDati.cBlocco
        Dim tempNumBlocchi, tempTempo As Integer
        Dim tempQuery As String
        Dim tempNumCanale, tempCanale As Integer
        Dim tempIndirizzo, tempStr As String
        ' Range bounds are passed to SQL as text in year-day-month order with any dots turned into
        ' colons, not as DateTime parameters.
        Dim tempInizio As String = Format(Me.MyState.mDataInizio, "yyyy-dd-MM HH:mm:ss")
        tempInizio = tempInizio.Replace(".", ":")
        Dim tempFine As String = Format(Me.MyState.mDataFine, "yyyy-dd-MM HH:mm:ss")
        tempFine = tempFine.Replace(".", ":")
        Dim tempOk As Boolean = True

        'Setta le visibilità per gli allarmi
        Select Case Me.MyState.mNumAllarmi
            ' Panel widths split roughly 900 pixels among the visible alarms: 900 for one, 448
            ' each for two, 297 for three, 222 for four.
            Case 0
                pAll1.Visible = False : pAll2.Visible = False : pAll3.Visible = False : pAll4.Visible = False
            Case 1
                pAll1.Visible = True : pAll1.Width = 900
                pAll2.Visible = False : pAll2.Width = 0
                pAll3.Visible = False : pAll3.Width = 0
                pAll4.Visible = False : pAll4.Width = 0
            Case 2
                pAll1.Visible = True : pAll1.Width = 448
                pAll2.Visible = True : pAll2.Width = 448
                pAll3.Visible = False : pAll3.Width = 0
                pAll4.Visible = False : pAll4.Width = 0
            Case 3
                pAll1.Visible = True : pAll1.Width = 297
                pAll2.Visible = True : pAll2.Width = 297
                pAll3.Visible = True : pAll3.Width = 297
                pAll4.Visible = False : pAll4.Width = 0
            Case 4
                pAll1.Visible = True : pAll1.Width = 222
                pAll2.Visible = True : pAll2.Width = 222
                pAll3.Visible = True : pAll3.Width = 222
                pAll4.Visible = True : pAll4.Width = 222
        End Select

        'Se ci sn allarmi disegna le barre in funzione di num allarmi e canali
        If Me.MyState.mNumAllarmi > 0 Then
            ' cGraphClass draws each alarm bar on the plot, while the matching HTML panel and
            ' label take the alarm's pen colour and name.
            For tempInt = 0 To Me.MyState.mNumAllarmi - 1
                'Mi disegna le etichette
                Me.mGraphClass.DisegnaAllarme(g, tempInt)
                Select Case tempInt
                    Case 0
                        pAll1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll1.Text = Me.MyState.mAllarmi(tempInt).Nome
                    Case 1
                        pAll2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll2.Text = Me.MyState.mAllarmi(tempInt).Nome
                    Case 2
                        pAll3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll3.Text = Me.MyState.mAllarmi(tempInt).Nome
                    Case 3
                        pAll4.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll4.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mAllarmi(tempInt).MyPen).Color
                        lAll4.Text = Me.MyState.mAllarmi(tempInt).Nome
                End Select

            Next
        End If

        ' Channel panels share about 894 pixels the same way: 894, 446 each, or 296 each. With no
        ' channels nothing is queried and True is returned.
        Select Case Me.MyState.mNumCanali
            Case 0
                pCh1.Visible = False
                pCh2.Visible = False
                pCh3.Visible = False
                lZoom.Width = 446 : lData.Width = 446 : lFitt.Width = 8

                Return tempOk
            Case 1
                pCh1.Visible = True : pCh1.Width = 894
                pCh2.Visible = False : pCh2.Width = 0
                pCh3.Visible = False : pCh3.Width = 0
                lZoom.Width = 446 : lData.Width = 446 : lFitt.Width = 8
            Case 2
                pCh1.Visible = True : pCh1.Width = 446
                pCh2.Visible = True : pCh2.Width = 446
                pCh3.Visible = False : pCh3.Width = 0
                lZoom.Width = 446 : lData.Width = 446 : lFitt.Width = 8
            Case 3
                pCh1.Visible = True : pCh1.Width = 296
                pCh2.Visible = True : pCh2.Width = 296
                pCh3.Visible = True : pCh3.Width = 296
                lZoom.Width = 446 : lData.Width = 446 : lFitt.Width = 8
        End Select

        Using Mycn As New SqlConnection(Me.MyState.ConnStr)
            Try
                Mycn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                tempOk = False
                ' Exit Function returns the function's default value, False, not tempOk.
                Exit Function
            End Try

            For tempCanale = 0 To Me.MyState.mNumCanali - 1
                Try
                    'Reset dei valori letti precedentemente
                    For tempTempo = 0 To 900
                        ' Slots 0 to 900 are reset to -10000, the marker for "no reading". Without
                        ' it values from an earlier render would show where the new range has no
                        ' data.
                        Me.mGraphClass.mValues(tempCanale, tempTempo) = -10000
                    Next
                    Dim myDs As New DataSet()
                    Dim myDap As New SqlClient.SqlDataAdapter()

                    If MyState.mTipoCerca = CtlState.TIPO_CERCA.TC_INDCAN Then
                        tempStr = Me.MyState.mCanali(tempCanale).Nome
                        ' Channel names have the form address - number. Example: "ABC - 5" has the
                        ' dash at index 4, so Substring(0, 3) gives "ABC" and Substring(6, 1)
                        ' gives "5". A name without a dash makes IndexOf return -1, the Substring
                        ' throws, and the Catch below marks this channel as failed.
                        tempInt = tempStr.IndexOf("-")
                        tempIndirizzo = tempStr.Substring(0, tempInt - 1)
                        tempNumCanale = CInt(tempStr.Substring(tempInt + 2, tempStr.Length - tempInt - 2))

                        'Creo una strringa ed un command - metodo corretto di eseguire il codice
                        tempQuery = "Select * from dbo.Blocchi where Indirizzo=@Indirizzo" & _
                                        " and NumCanale=@NumCanale" & _
                                        " and dateadd(second,TempoCampionamento*(NumMisure-1),TempoInizio)>=@Inizio" & _
                                        " and TempoInizio<=@Fine order by TempoInizio"
                    Else
                        ' A block is selected when its last sample time (start plus interval times
                        ' count minus one) is not before the range start and its first sample is
                        ' not after the range end. Example: start 10:00, 60 s interval, 11 samples
                        ' ends at 10:10, so it is kept for a range from 10:05 onward.
                        tempQuery = "Select * from dbo.Blocchi where IDCanale=@IDCanale" & _
                                    " and dateadd(second,TempoCampionamento*(NumMisure-1),TempoInizio)>=@Inizio" & _
                                         " and TempoInizio<=@Fine order by TempoInizio"
                    End If
                    myDap.SelectCommand = New SqlClient.SqlCommand(tempQuery, Mycn)
                    If MyState.mTipoCerca = CtlState.TIPO_CERCA.TC_INDCAN Then
                        myDap.SelectCommand.Parameters.AddWithValue("@Indirizzo", tempIndirizzo)
                        myDap.SelectCommand.Parameters.AddWithValue("@NumCanale", CStr(tempNumCanale))
                    Else
                        myDap.SelectCommand.Parameters.AddWithValue("@IDCanale", Me.MyState.mCanali(tempCanale).Nome & "")
                    End If
                    myDap.SelectCommand.Parameters.AddWithValue("@Inizio", tempInizio)
                    myDap.SelectCommand.Parameters.AddWithValue("@Fine", tempFine)

                    ' Rows come back ordered by TempoInizio, so blocks are drawn in time order.
                    myDap.Fill(myDs, "Blocchi")
                    tempNumBlocchi = myDs.Tables("Blocchi").Rows.Count
                    Dim Row As DataRow
                    tempTempo = 0
                    tempInt = 0
                    For Each Row In myDs.Tables("Blocchi").Rows
                        ' A single cBlocco instance is reused; each row overwrites its fields
                        ' before it is passed to DisegnaBlocco.
                        Blocco.InizioMisure = Row("TempoInizio")
                        Blocco.NumeroMisureSenzaRedim = Row("NumMisure")
                        Blocco.TempoCampionamento = Row("TempoCampionamento")
                        Blocco.NumeroBlocco = Row("NumBlocco")
                        ' Only the last two rows set mUM, and the last row's unit wins. Earlier
                        ' rows assign whatever mUM already holds, which can still be the previous
                        ' channel's unit. Example: with 5 rows, rows 3 and 4 read UM.
                        If tempInt >= myDs.Tables("Blocchi").Rows.Count - 2 Then mUM = Trim(Row("UM"))
                        'Modifica la M.U. in funzione dell'ultimo blocco caricato
                        Me.MyState.mCanali(tempCanale).Unita = mUM

                        'Manda la classe che si occupa di disegnare x il canale tempCanale
                        mGraphClass.DisegnaBlocco(g, Mycn, Blocco, tempCanale)
                        ' tempInt counts rows only to find the last two; it is reused as the dash
                        ' index above and as a loop index elsewhere.
                        tempInt += 1
                    Next

                    'Carica le label con gli ultimi valori letti (Ch1 - Ch2 - Ch3)
                    Dim tempLab As String = ""
                    ' Builds exactly 901 fields, one per slot, each followed by ";". Empty fields
                    ' mark slots without data, e.g. 12.5 at slot 0 and nothing at slot 1 gives
                    ' "12.5;;...".
                    For tempPasso As Integer = 0 To 900
                        If mGraphClass.mValues(tempCanale, tempPasso) > -10000 Then
                            ' And evaluates both sides, so mEtichette(tempCanale) must be set even
                            ' when value labels are off.
                            If Me.MyState.mValoriEtichette And Me.MyState.mEtichette(tempCanale).Tipi.Count > 0 Then

                                tempLab += Me.MyState.mEtichette(tempCanale).Etichetta(mGraphClass.mValues(tempCanale, tempPasso))
                            Else
                                tempLab += mGraphClass.mValues(tempCanale, tempPasso).ToString
                            End If
                        End If
                        tempLab += ";"
                    Next

                    ' Only channels 0 to 2 have script targets, matching the limit of three
                    ' channels.
                    Select Case tempCanale
                        Case 0 : Me.GraphScript.Ch1Values = tempLab
                        Case 1 : Me.GraphScript.Ch2Values = tempLab
                        Case 2 : Me.GraphScript.Ch3Values = tempLab
                    End Select

                Catch ex As Exception
                    ' The error is kept but the loop continues, so the other channels still draw
                    ' and this channel's labels are still styled below.
                    tempOk = False
                    mExMessage = ex.Message
                End Try

                ' Runs after the Try whether or not loading succeeded. Every label of the channel
                ' takes its pen colour and description tooltip; the unit label shows the unit set
                ' from the data.
                Select Case tempCanale
                    Case 0
                        pCh1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        pCh1.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lCh1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lCh1.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        ' In print mode the current-value label is hidden.
                        If Print Then
                            lCh1.Visible = False
                        Else
                            lCh1.Visible = True
                        End If
                        lNameCh1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lNameCh1.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lUnitCh1.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lUnitCh1.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lNameCh1.Text = Me.MyState.mCanali(tempCanale).Nome
                        lUnitCh1.Text = Me.MyState.mCanali(tempCanale).Unita
                    Case 1
                        pCh2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        pCh2.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lCh2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lCh2.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        If Print Then
                            lCh2.Visible = False
                        Else
                            lCh2.Visible = True
                        End If
                        lNameCh2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lNameCh2.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lUnitCh2.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lUnitCh2.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lNameCh2.Text = Me.MyState.mCanali(tempCanale).Nome
                        lUnitCh2.Text = Me.MyState.mCanali(tempCanale).Unita
                    Case 2
                        pCh3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        pCh3.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lCh3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lCh3.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        If Print Then
                            lCh3.Visible = False
                        Else
                            lCh3.Visible = True
                        End If

                        lNameCh3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lNameCh3.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lUnitCh3.BackColor = WindowsControlLibrary1.cGraphClass.IntToPen(Me.MyState.mCanali(tempCanale).MyPen).Color
                        lUnitCh3.ToolTip = Me.MyState.mCanali(tempCanale).Descrizione
                        lNameCh3.Text = Me.MyState.mCanali(tempCanale).Nome
                        lUnitCh3.Text = Me.MyState.mCanali(tempCanale).Unita
                End Select

            Next
        End Using
        Return tempOk
    End Function


    ''' <summary>
    ''' Gives cGraphClass the origin offset 8 and the current image sizes, then lets it compute the
    ''' time window and pixel step from the state. ControllaDimensioni must have run first.
    ''' </summary>
    Private Sub IntervalloTempo()

        'Carica le globali nella classe del Grafico x che deve disegnare
        Me.mGraphClass.Inizio = 8
        Me.mGraphClass.PbScalaHeight = tempPbScalaHeight
        Me.mGraphClass.PbScalaWidth = tempPbScalaWidth
        Me.mGraphClass.PanGraphHeight = tempPanGraphHeight
        Me.mGraphClass.PanGraphWidth = tempPanGraphWidth

        mGraphClass.IntervalloTempo()
    End Sub

#Region "Operazioni sul Grafico"
    ''' <summary>
    ''' Steps the zoom factor down by one, never below 1, and redraws scale and plot from the
    ''' restored state. The time window is not recomputed here. At factor 1 nothing changes and True
    ''' is returned.
    ''' </summary>
    Public Function ZoomIn() As Boolean
        Dim tempOk As Boolean = True
        CaricaStato()
        ControllaDimensioni() 'Verifica che l'utente non abbia modificato le dimensioni cliente
        If Me.MyState.mFattoreScala > 1 Then
            Me.MyState.mFattoreScala -= 1
            Me.MyState.mZoom = True


            Me.DisegnaScala()

            tempOk = Me.VisualizzaGrafico(False)
        End If
        Return tempOk
    End Function

    ''' <summary>
    ''' Steps the zoom factor up by one, never above 16, with the same redraw as ZoomIn. At 16
    ''' nothing changes and True is returned.
    ''' </summary>
    Public Function ZoomOut() As Boolean
        Dim tempOk As Boolean = True

        CaricaStato()
        ControllaDimensioni() 'Verifica che l'utente non abbia modificato le dimensioni cliente
        If Me.MyState.mFattoreScala < 16 Then
            Me.MyState.mFattoreScala += 1
            Me.MyState.mZoom = True
            Me.DisegnaScala()

            tempOk = Me.VisualizzaGrafico(False)
        End If
        Return tempOk
    End Function

    ''' <summary>
    ''' Lets the page restore the saved state before it reads or sets properties on a postback.
    ''' </summary>
    Public Sub PubCaricaStato()
        CaricaStato()
    End Sub

#End Region

#Region " Esportazioni "

    ''' <summary>
    ''' Builds the trend report and writes it to the HTTP response in the chosen format. Excel uses
    ''' the numeric record list; every other type uses the text list, where values may be replaced
    ''' by labels. Any error before the export leaves the reason in ExMessage and returns without
    ''' output.
    ''' </summary>
    Public Sub Esporta(ByVal tiposalva As ClassiBase.cEsporta.TIPO_ESPORTA, ByVal NomeUtente As String)
        Dim tempEsporta As New ClassiBase.cEsporta

        Try
            Dim tempIsInt As Boolean = False

            If tiposalva = ClassiBase.cEsporta.TIPO_ESPORTA.EXCEL Then tempIsInt = True

            ' A new report instance is created for each export, and the multilingual column
            ' captions are set as formula text before data is bound.
            MyRep = New WindowsControlLibrary1.crGraph

            'Inserisce le etichette Multilinguaggio
            MyRep.DataDefinition.FormulaFields("Tempo1").Text = mTempo1
            MyRep.DataDefinition.FormulaFields("Valore1").Text = mValore1
            MyRep.DataDefinition.FormulaFields("Tempo2").Text = mTempo2
            MyRep.DataDefinition.FormulaFields("Valore2").Text = mValore2
            MyRep.DataDefinition.FormulaFields("Tempo3").Text = mTempo3
            MyRep.DataDefinition.FormulaFields("Valore3").Text = mValore3

            ' PopolaCollection binds the data and fills the summary fields; on False its message
            ' is already in mExMessage.
            If Not PopolaCollection(MyRep, NomeUtente, tempIsInt) Then Exit Sub

            tempEsporta.TipoEsporta = tiposalva
            tempEsporta.MyReportDocument = MyRep
            tempEsporta.FileName = "Trend"
        Catch ex As Exception
            mExMessage = ex.Message
            Exit Sub
        End Try

        ' EsportaWeb writes to the current Response; on failure its own message is copied.
        If Not tempEsporta.EsportaWeb(Response) Then
            mExMessage = tempEsporta.ExMessage
        End If

        ' Both lists were created by PopolaCollection, so this point is only reached after it
        ' returned True.
        mExpData.Clear()
        mExpDataInt.Clear()


    End Sub

    ''' <summary>
    ''' Loads every sample in the range for the selected channels and merges them so that the n-th
    ''' sample of each channel sits in the n-th record. It then sets the report comments, author and
    ''' title and binds the list matching iIsInt. With zero channels it returns True before
    ''' querying, so no data source or summary is set.
    ''' </summary>
    Private Function PopolaCollection(ByVal crAll As ReportDocument, _
                                      ByVal NomeUtente As String, _
                                      ByVal iIsInt As Boolean) As Boolean
        'Carica la collection di classi x l'esportazione report
        mExpData = New List(Of WindowsControlLibrary1.cRecRep)
        mExpDataInt = New List(Of WindowsControlLibrary1.cRecRepInt)
        Dim myRec As New WindowsControlLibrary1.cRecRep
        Dim myRecInt As New WindowsControlLibrary1.cRecRepInt
        Dim tempCanale As Integer = 0
        Dim tempDataFine As Date = Now
        Dim tempDataInizio As Date
        ' Next 1-based record position per channel. Trace for rows ch0, ch1, ch0: ch0 at 1 > Count
        ' 0 makes record 1; ch1 at 1 is not > 1 so it reuses record 1 as Trend 2; ch0 at 2 > 1
        ' makes record 2.
        Dim tempInd() As Integer = {1, 1, 1}
        Dim tempSelect As String
        Dim tempTrend As Integer
        Dim tempInt As Integer
        Dim Strs As String
        Dim tempCondCanali As String = "", tempCondTempo As String = ""
        Dim tempOk As Boolean = True
        Dim tempStrInizio, tempStrFine As String

        ' A failed Open returns the default False with the message stored.
        Using Mycn As New SqlConnection(MyState.ConnStr)
            Try
                Mycn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                tempOk = False
                Exit Function
            End Try

            Try
                tempDataInizio = Me.MyState.mDataInizio
                tempDataFine = Me.MyState.mDataFine

                tempStrInizio = Format(tempDataInizio, "yyyy-dd-MM HH:mm:ss")
                tempStrInizio = tempStrInizio.Replace(".", ":")
                tempStrFine = Format(tempDataFine, "yyyy-dd-MM HH:mm:ss")
                tempStrFine = tempStrFine.Replace(".", ":")

                ' Each sample's time is its block start plus the sampling interval times its
                ' zero-based position; both range ends are inclusive.
                tempCondTempo = " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>=@Inizio" & _
                    " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<=@Fine "

                ' The channel filter uses @Can0 to @Can2 and ends with And, because it is placed
                ' inside the ON clause ahead of the block join condition.
                Select Case Me.MyState.mNumCanali
                    Case 0
                        Return tempOk
                    Case 1
                        tempCondCanali = "IDCanale=@Can0 And "
                    Case 2
                        tempCondCanali = "((IDCanale=@Can0) or (IDCanale=@Can1)) And "
                    Case 3
                        tempCondCanali = "((IDCanale=@Can0) or (IDCanale=" & _
                            "@Can1) or (IDCanale=@Can2)) And "
                End Select
                ' Rows are ordered by computed time across all channels, which is what keeps the
                ' per-channel counters in step with time.
                tempSelect = "select Tempo = dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio), Valore, IDCanale  from Blocchi inner join Misure on " & _
                tempCondCanali & " Blocchi.NumBlocco=Misure.NumBlocco " & tempCondTempo & " order by Tempo"

                Dim myDs As New DataSet()
                Dim myDap As New SqlClient.SqlDataAdapter(tempSelect, Mycn)
                myDap.SelectCommand.Parameters.AddWithValue("@Inizio", tempStrInizio)
                myDap.SelectCommand.Parameters.AddWithValue("@Fine", tempStrFine)
                ' Math.Min caps the parameters at three to match the at most three placeholders in
                ' the filter.
                For tempInt = 0 To Math.Min(Me.MyState.mNumCanali, 3) - 1
                    myDap.SelectCommand.Parameters.AddWithValue("@Can" & CStr(tempInt), Me.MyState.mCanali(tempInt).Nome & "")
                Next
                myDap.Fill(myDs, "DatiEx")
                Dim Row As DataRow
                For Each Row In myDs.Tables("DatiEx").Rows
                    ' Matches the row to a channel by trimmed IDCanale. If no name matches,
                    ' tempCanale keeps its previous value, starting at 0.
                    For tempInt = 0 To Me.MyState.mNumCanali - 1
                        If Row("IDCanale").ToString.Trim = Me.MyState.mCanali(tempInt).Nome Then
                            tempCanale = tempInt
                            Exit For
                        End If
                    Next

                    'Pur di piazzare i valori sulla stringa giusta ne rifaccio il conto al
                    'contrario e ripallino i valori che vengono riempiti
                    If iIsInt Then
                        ' A new record is created only when this channel has already filled every
                        ' existing record; otherwise its value goes into the record at its
                        ' counter.
                        If tempInd(tempCanale) > mExpDataInt.Count Then
                            myRecInt = New WindowsControlLibrary1.cRecRepInt
                        Else
                            myRecInt = mExpDataInt(tempInd(tempCanale) - 1)
                        End If
                        Select Case tempCanale
                            Case 0
                                myRecInt.Tempo1 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                myRecInt.Valore1 = CSng(Row("Valore"))
                            Case 1
                                myRecInt.Tempo2 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                myRecInt.Valore2 = CSng(Row("Valore"))
                            Case 2
                                myRecInt.Tempo3 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                myRecInt.Valore3 = CSng(Row("Valore"))
                        End Select
                        ' The same test as above decides whether the record is new and must be
                        ' appended, since a reused record already sits in the list.
                        If tempInd(tempCanale) > mExpDataInt.Count Then mExpDataInt.Add(myRecInt)
                    Else
                        If tempInd(tempCanale) > mExpData.Count Then
                            myRec = New WindowsControlLibrary1.cRecRep
                        Else
                            myRec = mExpData(tempInd(tempCanale) - 1)
                        End If
                        Select Case tempCanale
                            Case 0
                                myRec.Tempo1 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                ' When report labels are on and the channel has label types, the
                                ' value is shown through its label text; otherwise the raw value
                                ' text is used.
                                If Me.MyState.mReportEtichette And Me.MyState.mEtichette(0).Tipi.Count > 0 Then
                                    myRec.Valore1 = Me.MyState.mEtichette(0).Etichetta(CSng(Row("Valore")))
                                Else
                                    myRec.Valore1 = Row("Valore").ToString
                                End If

                            Case 1
                                myRec.Tempo2 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                If Me.MyState.mReportEtichette And Me.MyState.mEtichette(1).Tipi.Count > 0 Then
                                    myRec.Valore2 = Me.MyState.mEtichette(1).Etichetta(CSng(Row("Valore")))
                                Else
                                    myRec.Valore2 = Row("Valore").ToString
                                End If

                            Case 2
                                myRec.Tempo3 = Format(CDate(Row("Tempo")), mDateFormat & " HH:mm:ss")
                                If Me.MyState.mReportEtichette And Me.MyState.mEtichette(2).Tipi.Count > 0 Then
                                    myRec.Valore3 = Me.MyState.mEtichette(2).Etichetta(CSng(Row("Valore")))
                                Else
                                    myRec.Valore3 = Row("Valore").ToString
                                End If
                        End Select
                        If tempInd(tempCanale) > mExpData.Count Then mExpData.Add(myRec)
                    End If


                    ' Advances only this channel's counter, so channels with fewer samples leave
                    ' later Tempo and Valore fields of theirs empty.
                    tempInd(tempCanale) += 1
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                tempOk = False
                Exit Function
            End Try
        End Using

        'Costruisce l'etichetta sul grafico scelto
        Strs = ""
        ' Strs is never empty after this line, so each channel entry is preceded by ", ". The
        ' result reads like "Dal <start> al <end>, Trend 1: <name> (<unit>) ", and the unit in
        ' parentheses is omitted when it is empty.
        Strs = mDal & Format(tempDataInizio, mDateFormat & " HH:mm:ss") & mAl & Format(tempDataFine, mDateFormat & " HH:mm:ss")
        For tempTrend = 0 To Me.MyState.mNumCanali - 1
            If Strs <> "" Then Strs += ", "
            If Me.MyState.mCanali(tempTrend).Unita = "" Then
                Strs += "Trend " & CStr(tempTrend + 1) & ": " & Me.MyState.mCanali(tempTrend).Nome & " "
            Else
                Strs += "Trend " & CStr(tempTrend + 1) & ": " & Me.MyState.mCanali(tempTrend).Nome & " (" & Me.MyState.mCanali(tempTrend).Unita & ") "
            End If
        Next
        ' The comments carry the range and channel list, the author carries the user prefix plus
        ' name, and the title is fixed text.
        crAll.SummaryInfo.ReportComments = Strs
        crAll.SummaryInfo.ReportAuthor = mUserRep & NomeUtente
        crAll.SummaryInfo.ReportTitle = "Ralravik Telecontrollo - Trend"

        ' The bound list must match the layout expected by the report: numeric records for Excel,
        ' text records otherwise.
        If iIsInt Then
            crAll.SetDataSource(mExpDataInt)
        Else
            crAll.SetDataSource(mExpData)
        End If


        Return tempOk
    End Function

#End Region

    ''' <summary>
    ''' Replaces report captions, range words, the user prefix and the date label text from the
    ''' language section "WebGrapgControl", spelled as here. Each lookup also receives the current
    ''' text. If the section cannot be selected, every text stays as it is.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("WebGrapgControl") Then
            mTempo1 = Lang.CercaVoce("Tempo1", mTempo1)
            mTempo2 = Lang.CercaVoce("Tempo2", mTempo2)
            mTempo3 = Lang.CercaVoce("Tempo3", mTempo3)


            'Etichette grafico
            mValore1 = Lang.CercaVoce("Valore1", mValore1)
            mValore2 = Lang.CercaVoce("Valore2", mValore2)
            mValore3 = Lang.CercaVoce("Valore3", mValore3)
            mDal = Lang.CercaVoce("Dal", mDal)
            mAl = Lang.CercaVoce("Al", mAl)
            mUserRep = Lang.CercaVoce("UserRep", mUserRep)


            'Controls WEB su Grafico Storico
            'Titoli Grafici
            lData.Text = Lang.CercaVoce("lData", lData.Text)

        End If

    End Sub

End Class
