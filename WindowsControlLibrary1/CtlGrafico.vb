' Plots up to three measurement channels and up to four alarm bands across a time window, using
' blocks read from a SQL Server database or, in real-time mode, values pushed in through the
' default indexer. Public properties fill the settings held in mStato. Visualize redraws in a
' fixed order: IntervalloTempo works out the window, DisegnaScala paints the scale picture,
' DisegnaGriglia replaces the plot bitmap, and DisegnaGrafico draws alarms and traces on it and
' then lays out the legend through AggiornaLabel. Per-column values left in mGraphClass.mValues
' feed the crosshair readout, with -10000 meaning no sample throughout. Timer1 drives real-time
' mode, while export and printing reuse the same settings and report failures through a False
' return and ExMessage.
Imports ClassiBase

Public Class CtlGrafico
	Implements ILanguage

#Region "Variabili"

    ''' <summary>
    ''' Drawing helper: its Stato, its per-column value table mValues and its seconds-per-pixel step
    ''' PassoSec are read by the drawing, crosshair and real-time code below.
    ''' </summary>
    Private mGraphClass As cGraphClass = New cGraphClass
    ''' <summary>
    ''' Taken from mGraphClass.Stato when the field is initialised; the public channel, alarm, scale
    ''' and search settings read and write it.
    ''' </summary>
    Private mStato As CtlState = mGraphClass.Stato
    ''' <summary>
    ''' Grid pen for the scrolling real-time grid; DisegnaGrigliaRT sets it to a 0.7-wide 3-on 3-off
    ''' dash on each call.
    ''' </summary>
    Private mPenGrid As New System.Drawing.Pen(Color.Gray)
    Private mGraphWidth As Integer = 900
    Private mGraphHeight As Integer = 500
    ''' <summary>
    ''' Culture short date pattern with a four-digit year cut to two, e.g. dd/MM/yyyy becomes
    ''' dd/MM/yy; used for label dates, the real-time grid stamp and exported times.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    ''' <summary>
    ''' Now is formatted to text and converted back to Date, which drops the fractional seconds.
    ''' </summary>
    Private mMaxData As Date = Now.ToString(mDateFormat & " HH:mm:ss")
    Private mMinData As Date = Now.AddHours(-1).ToString(mDateFormat & " HH:mm:ss")
    Private mMaxMinDataDone As Boolean = True
    Private mBackColor As Color = Color.Black
    ''' <summary>
    ''' Written only on failure, by the database, print and export paths, so it keeps the last error
    ''' text after later successful calls.
    ''' </summary>
    Private mExMessage As String
    Private ConnStr As String
    Private mUM As String
    ''' <summary>
    ''' True between AvviaRealTimeMode and FermaRealTimeMode; it changes how AggiornaLabel,
    ''' DisegnaIndicatore and MyResize place the crosshair.
    ''' </summary>
    Private mRealTimeMode As Boolean = False
    ''' <summary>
    ''' Seconds between real-time steps.
    ''' </summary>
    Private mInterval As Integer
    ''' <summary>
    ''' In real-time mode, True reloads the window from the database each step, False scrolls the
    ''' bitmap and plots the pushed values.
    ''' </summary>
    Private mDb As Boolean
    ''' <summary>
    ''' Time of the last real-time step; it advances by exact intervals so a late timer catches up
    ''' one step per tick.
    ''' </summary>
    Private mLastTime As Date
    ''' <summary>
    ''' Makes the first real-time legend update put the crosshair at the bottom-right corner instead
    ''' of its current position.
    ''' </summary>
    Private mFirstTime As Boolean = True
    ''' <summary>
    ''' Column counters for the scrolling grid: mPatternHor cycles 0 to 5 to dash the horizontal
    ''' lines, mPatternVer cycles 1 to width\9 to space the vertical lines.
    ''' </summary>
    Private mPatternHor As Integer
    Private mPatternVer As Integer
    ''' <summary>
    ''' Latest real-time value per channel, index 0 to 2; -10000 means no value, so nothing is
    ''' plotted and the readout label is blanked.
    ''' </summary>
    Private mValuesRT() As Single = {-10000, -10000, -10000}
    ''' <summary>
    ''' Value plotted on the previous real-time step, used as the start of the next one-pixel line
    ''' segment.
    ''' </summary>
    Private mValuesRTOld() As Single = {-10000, -10000, -10000}
    ''' <summary>
    ''' Toggled on plots narrower than 600 pixels so the time stamp appears only at every other
    ''' vertical grid line.
    ''' </summary>
    Private mDrawLabel As Boolean = True
    Private mThread As System.Threading.Thread
    ''' <summary>
    ''' Matches VisualizzaRT so it can be passed to Invoke and run on the control's thread.
    ''' </summary>
    Public Delegate Function VisualizzaRTDelegate() As Boolean
    Private ThreadSafeVisRT As VisualizzaRTDelegate
    ''' <summary>
    ''' Serialises crosshair updates made through DisegnaIndicatoreRT.
    ''' </summary>
    Private mMutexInd As New System.Threading.Mutex
    Private mTitoloStampa As String
    ''' <summary>
    ''' One tooltip per channel (0 to 2), created in CtlGrafico_Load and filled with the channel
    ''' description by the Canali setter.
    ''' </summary>
    Private mToolTip(2) As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' One tooltip per alarm (0 to 3), created in CtlGrafico_Load and filled by the Allarmi setter.
    ''' </summary>
    Private mToolTipAll(3) As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Report rows with text values, built by PopolaCollection for non-Excel exports and cleared by
    ''' SalvaDati after each export.
    ''' </summary>
    Private mExpData As List(Of cRecRep)
    ''' <summary>
    ''' Report rows with Single values, built for Excel exports.
    ''' </summary>
    Private mExpDataInt As List(Of cRecRepInt)
    Private mExCanali As Collection
    Private mExportDir As String

#End Region

#Region "Language"

    ''' <summary>
    ''' Report column headings; the defaults carry single quotes because SalvaDati assigns them as
    ''' Crystal Reports formula text, where a string literal needs them.
    ''' </summary>
    Private mTempo1 As String = "'Data/Ora Trend 1'"
    Private mTempo2 As String = "'Data/Ora Trend 2'"
    Private mTempo3 As String = "'Data/Ora Trend 3'"
    Private mValore1 As String = "'Valore Trend 1'"
    Private mValore2 As String = "'Valore Trend 2'"
    Private mValore3 As String = "'Valore Trend 3'"
    ''' <summary>
    ''' Words placed around the window dates in the report comments and before the user name in the
    ''' report author.
    ''' </summary>
    Private mDal As String = "Dal "
    Private mAl As String = " al "
    Private mUserRep As String = "UTENTE: "

    ''' <summary>
    ''' Replaces each text whose key exists in the GraphCtl section and leaves the others unchanged;
    ''' with no such section nothing changes.
    ''' </summary>
    Public Sub UpdateLanguage(Lang As cLanguage) Implements ILanguage.UpdateLanguage
        Dim Groups As ClassiBase.cLangSection

        If Lang.ContainsKey("GraphCtl") Then
            Groups = Lang("GraphCtl")

            If Groups.ContainsKey("Tempo1") Then mTempo1 = Groups("Tempo1").Valore
            If Groups.ContainsKey("Tempo2") Then mTempo2 = Groups("Tempo2").Valore
            If Groups.ContainsKey("Tempo3") Then mTempo3 = Groups("Tempo3").Valore
            If Groups.ContainsKey("Valore1") Then mValore1 = Groups("Valore1").Valore
            If Groups.ContainsKey("Valore2") Then mValore2 = Groups("Valore2").Valore
            If Groups.ContainsKey("Valore3") Then mValore3 = Groups("Valore3").Valore

            If Groups.ContainsKey("Dal") Then mDal = Groups("Dal").Valore
            If Groups.ContainsKey("Al") Then mAl = Groups("Al").Valore
            If Groups.ContainsKey("UserRep") Then mUserRep = Groups("UserRep").Valore

        End If

    End Sub

#End Region

#Region "Proprietà"

    Public Event MyClick()

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

	''' <summary>
	''' Default indexer, so a caller writes ctl(i) = value for channel i from 0 to 2; the values are
	''' plotted only by DisegnaGraficoRT, i.e. in real-time mode with mDb False.
	''' </summary>
	Default Public Property RealTimeData(ByVal index As Integer) As Single
		Get
			Return mValuesRT(index)
		End Get
		Set(ByVal Value As Single)
			mValuesRT(index) = Value
		End Set
	End Property

	''' <summary>
	''' TC_IDCAN matches channels by IDCanale; any other value matches them by Indirizzo and
	''' NumCanale, in the queries, the legend names and the export.
	''' </summary>
	Public Property TipoCerca() As CtlState.TIPO_CERCA
		Get
			Return mStato.mTipoCerca
		End Get
		Set(ByVal Value As CtlState.TIPO_CERCA)
			mStato.mTipoCerca = Value
		End Set
	End Property

	Public Property ConnectionString() As String
		Get
			Return ConnStr
		End Get
		Set(ByVal Value As String)
			ConnStr = Value
		End Set
	End Property

	Public ReadOnly Property DataInizio() As Date
		Get
			Return mStato.mDataInizio
		End Get
	End Property

	Public ReadOnly Property DataFine() As Date
		Get
			Return mStato.mDataFine
		End Get
	End Property

	Public ReadOnly Property ExportDir() As String
		Get
			Return mExportDir
		End Get
	End Property

	Public Property ScalaEtichette() As Boolean
		Get
			Return mStato.mScalaEtichette
		End Get
		Set(ByVal Value As Boolean)
			mStato.mScalaEtichette = Value
		End Set
	End Property

	Public Property ValoriEtichette() As Boolean
		Get
			Return mStato.mValoriEtichette
		End Get
		Set(ByVal Value As Boolean)
			mStato.mValoriEtichette = Value
		End Set
	End Property

	Public Property ReportEtichette() As Boolean
		Get
			Return mStato.mReportEtichette
		End Get
		Set(ByVal Value As Boolean)
			mStato.mReportEtichette = Value
		End Set
	End Property

	''' <summary>
	''' Storing a channel also sets its Descrizione as the tooltip of that channel's three legend
	''' labels. The tooltips exist only after CtlGrafico_Load, so channels should be set once the
	''' control has loaded. Index 0 to 2 are the only ones that get a tooltip.
	''' </summary>
	Public Property Canali(ByVal temp As Integer) As CtlState.Canale
		Get
			Return mStato.mCanali(temp)
		End Get
		Set(ByVal Value As CtlState.Canale)
			mStato.mCanali(temp) = Value
			mMaxMinDataDone = False
			Select Case temp
				Case 0
					mToolTip(temp).SetToolTip(Me.lCh1, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lNameCh1, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lUnitCh1, mStato.mCanali(temp).Descrizione)
				Case 1
					mToolTip(temp).SetToolTip(Me.lCh2, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lNameCh2, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lUnitCh2, mStato.mCanali(temp).Descrizione)
				Case 2
					mToolTip(temp).SetToolTip(Me.lCh3, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lNameCh3, mStato.mCanali(temp).Descrizione)
					mToolTip(temp).SetToolTip(Me.lUnitCh3, mStato.mCanali(temp).Descrizione)
			End Select
		End Set
	End Property

	Public Property Etichette(ByVal index As Integer) As ClassiBase.IListaLabel
		Get
			Return mStato.mEtichette(index)
		End Get
		Set(ByVal Value As ClassiBase.IListaLabel)
			mStato.mEtichette(index) = Value
		End Set
	End Property

	''' <summary>
	''' Storing an alarm sets its Descrizione as the tooltip of its legend label; same ordering rule
	''' as Canali, with index 0 to 3.
	''' </summary>
	Public Property Allarmi(ByVal temp As Integer) As CtlState.Allarme
		Get
			Return mStato.mAllarmi(temp)
		End Get
		Set(ByVal Value As CtlState.Allarme)
			mStato.mAllarmi(temp) = Value
			Select Case temp
				Case 0
					mToolTipAll(temp).SetToolTip(Me.lAll1, mStato.mAllarmi(temp).Descrizione)
				Case 1
					mToolTipAll(temp).SetToolTip(Me.lAll2, mStato.mAllarmi(temp).Descrizione)
				Case 2
					mToolTipAll(temp).SetToolTip(Me.lAll3, mStato.mAllarmi(temp).Descrizione)
				Case 3
					mToolTipAll(temp).SetToolTip(Me.lAll4, mStato.mAllarmi(temp).Descrizione)
			End Select
		End Set
	End Property

    ''' <summary>
    ''' Accepts 0 to 3 and ignores other values without error.
    ''' </summary>
    Public Property NumCanali() As Integer
        Get
            Return mStato.mNumCanali
        End Get
        Set(ByVal Value As Integer)
            If (Value >= 0 And Value < 4) Then
                mStato.mNumCanali = Value
                mMaxMinDataDone = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0 to 4 and ignores other values without error.
    ''' </summary>
    Public Property NumAllarmi() As Integer
        Get
            Return mStato.mNumAllarmi
        End Get
        Set(ByVal Value As Integer)
            If (Value >= 0 And Value < 5) Then
                mStato.mNumAllarmi = Value
            End If
        End Set
    End Property

    Public Property ScaleTop() As Integer
        Get
            Return mStato.mScaleTop
        End Get
        Set(ByVal Value As Integer)
            mStato.mScaleTop = Value
        End Set
    End Property

    Public Property ScaleBottom() As Integer
        Get
            Return mStato.mScaleBottom
        End Get
        Set(ByVal Value As Integer)
            mStato.mScaleBottom = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts 1 to 16, the same range ZoomIn and ZoomOut step through; a valid value also sets
    ''' mZoom.
    ''' </summary>
    Public Property ScaleFactor() As Integer
        Get
            Return mStato.mFattoreScala
        End Get
        Set(ByVal Value As Integer)
            If (Value > 0 And Value < 17) Then
                mStato.mFattoreScala = Value
                mStato.mZoom = True
            End If
        End Set
    End Property

    Public Property TitoloStampa() As String
        Get
            Return mTitoloStampa
        End Get
        Set(ByVal Value As String)
            mTitoloStampa = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the Color on the helper and its ARGB integer in the state; DisegnaIndicatore compares
    ''' the helper colour with black to choose the crosshair colour.
    ''' </summary>
    Public Property MyBackColor() As System.Drawing.Color
        Get
            Return mGraphClass.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mGraphClass.BackColor = Value
            mStato.mBackColor = Value.ToArgb
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Both ends are formatted with the display pattern and converted back to Date on assignment,
    ''' so seconds survive but fractions do not; mZoom is cleared before the redraw.
    ''' </summary>
    Public Sub VisualizzaIntervallo(ByVal Inizio As Date, ByVal Fine As Date)
        mStato.mDataFineUt = Format(Fine, mDateFormat & " HH:mm:ss")
        mStato.mDataInizioUt = Format(Inizio, mDateFormat & " HH:mm:ss")
        mStato.mZoom = False
        Visualizza()
    End Sub

    ''' <summary>
    ''' The steps run in dependency order: the window is computed first, and DisegnaGriglia must
    ''' create the plot bitmap before DisegnaGrafico draws on it. Only DisegnaGrafico's result is
    ''' returned.
    ''' </summary>
    Public Function Visualizza() As Boolean
        Dim b As Boolean = True
        Call Intervallotempo()
        Call DisegnaScala()
        Call DisegnaGriglia()
        b = DisegnaGrafico(False)
        Return b
    End Function

    ''' <summary>
    ''' Creates the tooltips the Canali and Allarmi setters rely on, starts with no channels and
    ''' blank legend text, and centres the crosshair, e.g. at (450, 250) on a 900x500 plot.
    ''' </summary>
    Private Sub CtlGrafico_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim itemp As Integer

        mStato.mNumCanali = 0
        For itemp = 0 To 2
            mToolTip(itemp) = New System.Windows.Forms.ToolTip
            Select Case itemp
                Case 0
                    mToolTip(itemp).SetToolTip(Me.lCh1, "")
                    mToolTip(itemp).SetToolTip(Me.lNameCh1, "")
                    mToolTip(itemp).SetToolTip(Me.lUnitCh1, "")
                Case 1
                    mToolTip(itemp).SetToolTip(Me.lCh2, "")
                    mToolTip(itemp).SetToolTip(Me.lNameCh2, "")
                    mToolTip(itemp).SetToolTip(Me.lUnitCh2, "")
                Case 2
                    mToolTip(itemp).SetToolTip(Me.lCh3, "")
                    mToolTip(itemp).SetToolTip(Me.lNameCh3, "")
                    mToolTip(itemp).SetToolTip(Me.lUnitCh3, "")
            End Select
        Next

        For itemp = 0 To 3
            mToolTipAll(itemp) = New System.Windows.Forms.ToolTip
            Select Case itemp
                Case 0
                    mToolTipAll(itemp).SetToolTip(Me.lAll1, "")
                Case 1
                    mToolTipAll(itemp).SetToolTip(Me.lAll2, "")
                Case 2
                    mToolTipAll(itemp).SetToolTip(Me.lAll3, "")
                Case 3
                    mToolTipAll(itemp).SetToolTip(Me.lAll4, "")
            End Select
        Next

        lNameCh1.Text = ""
        lNameCh2.Text = ""
        lNameCh3.Text = ""
        lUnitCh1.Text = ""
        lUnitCh2.Text = ""
        lUnitCh3.Text = ""
        DisegnaIndicatore(panGraph.Width \ 2, panGraph.Height \ 2)
    End Sub

    ''' <summary>
    ''' Sends the current layout to the helper before it computes the time window; Inizio is the
    ''' vertical offset of the plot relative to the scale picture.
    ''' </summary>
    Private Sub Intervallotempo()
        mGraphClass.Inizio = panGraph.Top - pbScala.Top
        mGraphClass.PbScalaHeight = pbScala.Height
        mGraphClass.PbScalaWidth = pbScala.Width
        mGraphClass.PanGraphHeight = panGraph.Height
        mGraphClass.PanGraphWidth = panGraph.Width

        mGraphClass.IntervalloTempo()
    End Sub

    ''' <summary>
    ''' The layout is sent again because a resize may have changed the sizes since IntervalloTempo
    ''' ran. A fresh bitmap is swapped in before the old one is disposed, so the picture box never
    ''' shows a disposed image.
    ''' </summary>
    Private Sub DisegnaScala()
        Dim bm As Bitmap
        Dim gr As Graphics

        mGraphClass.Inizio = panGraph.Top - pbScala.Top
        mGraphClass.PbScalaHeight = pbScala.Height
        mGraphClass.PbScalaWidth = pbScala.Width
        mGraphClass.PanGraphHeight = panGraph.Height
        mGraphClass.PanGraphWidth = panGraph.Width

        bm = New Bitmap(pbScala.Width, pbScala.Height)
        Dim oldImage As Image = pbScala.Image
        pbScala.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()
        gr = Graphics.FromImage(pbScala.Image)
        gr.Clear(System.Drawing.Color.FromName("Control"))

        mGraphClass.DisegnaScala(gr)

        gr.Dispose()
    End Sub


    ''' <summary>
    ''' Delegate with the same signature as DisegnaGrafico.
    ''' </summary>
    Public Delegate Function DisGrDel(ByVal Print As Boolean) As Boolean


#Region "Disegna Grafico"

    ''' <summary>
    ''' Draws alarms, then, for each channel, loads the blocks overlapping the window and lets the
    ''' helper draw them, filling mValues for the crosshair. It ends by laying out the legend. It
    ''' returns False if the connection or any channel fails, with the message in ExMessage. Print
    ''' is passed on to AggiornaLabel to hide the value readouts.
    ''' </summary>
    Private Function DisegnaGrafico(ByVal Print As Boolean) As Boolean
        Dim gr As Graphics
        Dim cmd As SqlClient.SqlCommand
        Dim da As SqlClient.SqlDataAdapter
        Dim ds As DataSet

        Dim dr As DataRow
        Dim B As StruttureDati.cBlocco = New StruttureDati.cBlocco
        Dim i, j As Integer
        Dim MyEnum As IEnumerator

        Dim NumBlocchi As Integer

        Dim Res As Boolean
        Dim StrTempoInizio, StrTempoFine As String

        ' Window ends are sent as text in year-day-month order. In a .NET format string ':' stands
        ' for the culture time separator, so the Replace turns a '.' separator back into ':'.
        StrTempoInizio = Format(mStato.mDataInizio, "yyyy-dd-MM HH:mm:ss")
        StrTempoInizio = Replace(StrTempoInizio, ".", ":")

        StrTempoFine = Format(mStato.mDataFine, "yyyy-dd-MM HH:mm:ss")
        StrTempoFine = Replace(StrTempoFine, ".", ":")

        Res = True

        ' Draws on the bitmap DisegnaGriglia created, so DisegnaGriglia has to run first or
        ' panGraph.Image is empty.
        gr = Graphics.FromImage(panGraph.Image)
        Try


            ' Alarms are painted first, so the traces drawn later on the same Graphics appear over
            ' them.
            If mStato.mNumAllarmi > 0 Then
                For i = 0 To mStato.mNumAllarmi - 1
                    Call mGraphClass.DisegnaAllarme(gr, i)
                Next
            End If

            If mStato.mNumCanali > 0 Then
                Using cnn As New SqlClient.SqlConnection(ConnStr)

                    Try
                        cnn.Open()
                    Catch ex As Exception
                        mExMessage = ex.Message
                        Res = False
                        ' Leaving here still closes the connection and disposes gr, but
                        ' AggiornaLabel is skipped; the function result has not been assigned yet,
                        ' so it returns False.
                        Exit Function
                    End Try

                    For i = 0 To mStato.mNumCanali - 1
                        Try

                            ' Resets columns 0 to 900 of this channel to the no-sample marker, so
                            ' columns that no block covers read as empty in the crosshair readout.
                            For j = 0 To 900
                                mGraphClass.mValues(i, j) = -10000
                            Next

                            ds = New DataSet
                            da = New SqlClient.SqlDataAdapter
                            cmd = cnn.CreateCommand()

                            If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                                cmd.Parameters.Add(New SqlClient.SqlParameter("@IDCanale", Data.SqlDbType.NVarChar))
                                cmd.Parameters("@IDCanale").Value = mStato.mCanali(i).Nome
                                ' Keeps blocks that overlap the window: a block's last sample is
                                ' TempoInizio plus TempoCampionamento*(NumMisure-1) seconds. E.g.
                                ' a block starting 10:00:00 with 10 s sampling and 7 samples ends
                                ' 10:01:00, so it is kept for a window starting 10:00:30 even
                                ' though it began earlier.
                                cmd.CommandText = "Select * from dbo.Blocchi where IDCanale=@IDCanale and dateadd(second,TempoCampionamento*(NumMisure-1),TempoInizio)>=@Inizio and TempoInizio<=@Fine order by TempoInizio"
                            Else
                                cmd.Parameters.Add(New SqlClient.SqlParameter("@Indirizzo", Data.SqlDbType.NVarChar))
                                cmd.Parameters.Add(New SqlClient.SqlParameter("@NumCanale", Data.SqlDbType.Int))
                                cmd.Parameters("@Indirizzo").Value = mStato.mCanali(i).Indirizzo
                                cmd.Parameters("@NumCanale").Value = mStato.mCanali(i).NumCanale
                                cmd.CommandText = "Select * from dbo.Blocchi where Indirizzo=@Indirizzo and NumCanale =@NumCanale and dateadd(second,TempoCampionamento*(NumMisure-1),TempoInizio)>=@Inizio and TempoInizio<=@Fine order by TempoInizio"
                            End If

                            cmd.Parameters.Add(New SqlClient.SqlParameter("@Inizio", Data.SqlDbType.NVarChar))
                            cmd.Parameters("@Inizio").Value = StrTempoInizio
                            cmd.Parameters.Add(New SqlClient.SqlParameter("@Fine", Data.SqlDbType.NVarChar))
                            cmd.Parameters("@Fine").Value = StrTempoFine

                            da.SelectCommand = cmd

                            da.Fill(ds, "Blocchi")

                            NumBlocchi = ds.Tables("Blocchi").Rows.Count

                            j = 0
                            Dim MyCont As Integer = 0
                            MyEnum = ds.Tables("Blocchi").Rows.GetEnumerator
                            While MyEnum.MoveNext

                                dr = CType(MyEnum.Current, DataRow)

                                ' One cBlocco instance is reused for every row of every channel;
                                ' each row overwrites its fields before DisegnaBlocco draws it.
                                B.InizioMisure = dr.Item("TempoInizio")
                                B.NumeroMisureSenzaRedim = dr.Item("NumMisure")
                                B.TempoCampionamento = CType(dr.Item("TempoCampionamento"), Int16)
                                B.NumeroBlocco = CType(dr.Item("NumBlocco"), Int32)
                                ' mUM is refreshed only on the last two rows, e.g. rows 3 and 4 of
                                ' 5, so after the loop the channel unit comes from the final row.
                                If MyCont >= ds.Tables("Blocchi").Rows.Count - 2 Then mUM = Trim(dr("UM"))
                                mStato.mCanali(i).Unita = mUM
                                Call mGraphClass.DisegnaBlocco(gr, cnn, B, i)
                                MyCont = MyCont + 1
                            End While

                        Catch ex As Exception
                            Res = False
                            mExMessage = ex.Message
                        End Try

                        ' The unit label is updated even after a failed channel.
                        Select Case i
                            Case 0
                                lUnitCh1.Text = mStato.mCanali(i).Unita
                            Case 1
                                lUnitCh2.Text = mStato.mCanali(i).Unita
                            Case 2
                                lUnitCh3.Text = mStato.mCanali(i).Unita
                        End Select
                    Next

                End Using
            End If

        Finally
            gr.Dispose()
        End Try

        ' Legend layout runs after drawing so the unit text read above is in place.
        Call AggiornaLabel(Print)

        DisegnaGrafico = Res
    End Function

#End Region

#Region "UtilityLabel"

    ''' <summary>
    ''' Clamps a label width to 31 through 100, e.g. (300-100)\2 = 100 stays 100, while (100-100)\2
    ''' = 0 becomes 31.
    ''' </summary>
    Private Function LimitiLabel(ByVal MyWidth As Integer) As Integer
        If MyWidth > 100 Then
            LimitiLabel = 100
        ElseIf MyWidth < 31 Then
            LimitiLabel = 31
        Else
            LimitiLabel = MyWidth
        End If
    End Function

    ''' <summary>
    ''' Sizes and colours one legend strip per channel and one label per alarm by splitting the plot
    ''' width equally. It fills names and colours from the state and then places the crosshair.
    ''' </summary>
    Private Sub AggiornaLabel(ByVal Print As Boolean)
        Dim i As Integer

        ' With no channels it returns here, so the alarm labels and the crosshair are left as they
        ' were.
        Select Case mStato.mNumCanali
            Case 0
                pCh1.Visible = False
                pCh2.Visible = False
                pCh3.Visible = False
                Exit Sub
            Case 1
                pCh1.Visible = True
                pCh2.Visible = False
                pCh3.Visible = False
                pCh1.Left = panGraph.Location.X
                pCh1.Width = panGraph.Width

                ' Name and unit labels share the strip minus 100 pixels, e.g. a 900-pixel strip
                ' gives (900-100)\2 = 400, clamped to 100.
                lNameCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)
                lUnitCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)

            Case 2
                pCh1.Visible = True
                pCh2.Visible = True
                pCh3.Visible = False
                pCh1.Left = panGraph.Location.X
                pCh1.Width = panGraph.Width \ 2

                lNameCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)
                lUnitCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)

                ' Strips get equal integer shares, e.g. a 901-pixel plot with three channels gives
                ' 300-pixel strips at X, X+300 and X+600.
                pCh2.Left = panGraph.Location.X + panGraph.Width \ 2
                pCh2.Width = panGraph.Width \ 2

                lNameCh2.Width = LimitiLabel((pCh2.Width - 100) \ 2)
                lUnitCh2.Width = LimitiLabel((pCh2.Width - 100) \ 2)

            Case 3
                pCh1.Visible = True
                pCh2.Visible = True
                pCh3.Visible = True
                pCh1.Left = panGraph.Location.X
                pCh1.Width = panGraph.Width \ 3

                lNameCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)
                lUnitCh1.Width = LimitiLabel((pCh1.Width - 100) \ 2)

                pCh2.Left = panGraph.Location.X + panGraph.Width \ 3
                pCh2.Width = panGraph.Width \ 3

                lNameCh2.Width = LimitiLabel((pCh2.Width - 100) \ 2)
                lUnitCh2.Width = LimitiLabel((pCh2.Width - 100) \ 2)

                pCh3.Left = panGraph.Location.X + 2 * (panGraph.Width \ 3)
                pCh3.Width = panGraph.Width \ 3

                lNameCh3.Width = LimitiLabel((pCh3.Width - 100) \ 2)
                lUnitCh3.Width = LimitiLabel((pCh3.Width - 100) \ 2)

        End Select

        For i = 0 To mStato.mNumCanali - 1
            Select Case i
                Case 0
                    ' Strip, readout and name take the colour of the channel pen, so the legend
                    ' matches the trace.
                    pCh1.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    lCh1.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    ' When printing, the value readout is hidden so the page shows only names and
                    ' units.
                    If Print Then
                        lCh1.Visible = False
                    Else
                        lCh1.Visible = True
                    End If
                    lNameCh1.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    ' Right-aligns the unit label inside the readout label with a 4-pixel margin.
                    lUnitCh1.Left = lCh1.Width - 4 - lUnitCh1.Width

                    ' The legend name follows the search mode: the channel name, or address and
                    ' channel number such as "12 - 3".
                    If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                        lNameCh1.Text = mStato.mCanali(i).Nome
                    Else
                        lNameCh1.Text = mStato.mCanali(i).Indirizzo & " - " & mStato.mCanali(i).NumCanale
                    End If
                Case 1
                    pCh2.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    lCh2.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    If Print Then
                        lCh2.Visible = False
                    Else
                        lCh2.Visible = True
                    End If
                    lNameCh2.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    lUnitCh2.Left = lCh2.Width - 4 - lUnitCh2.Width
                    If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                        lNameCh2.Text = mStato.mCanali(i).Nome
                    Else
                        lNameCh2.Text = mStato.mCanali(i).Indirizzo & " - " & mStato.mCanali(i).NumCanale
                    End If
                Case 2
                    pCh3.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    lCh3.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    If Print Then
                        lCh3.Visible = False
                    Else
                        lCh3.Visible = True
                    End If
                    lNameCh3.BackColor = cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Color
                    lUnitCh3.Left = lCh3.Width - 4 - lUnitCh3.Width

                    If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                        lNameCh3.Text = mStato.mCanali(i).Nome
                    Else
                        lNameCh3.Text = mStato.mCanali(i).Indirizzo & " - " & mStato.mCanali(i).NumCanale
                    End If

            End Select

        Next

        ' Date and zoom labels each take half the plot width, with the zoom label on the right.
        lData.Width = panGraph.Width \ 2
        lZoom.Width = panGraph.Width \ 2
        lZoom.Left = panGraph.Left + lData.Width

        ' Alarm labels are split the same way as channel strips, up to four.
        Select Case mStato.mNumAllarmi
            Case 0
                lAll1.Visible = False
                lAll2.Visible = False
                lAll3.Visible = False
                lAll4.Visible = False
            Case 1
                lAll1.Visible = True
                lAll2.Visible = False
                lAll3.Visible = False
                lAll4.Visible = False
                lAll1.Left = panGraph.Location.X
                lAll1.Width = panGraph.Width
            Case 2
                lAll1.Visible = True
                lAll2.Visible = True
                lAll3.Visible = False
                lAll4.Visible = False
                lAll1.Left = panGraph.Location.X
                lAll1.Width = panGraph.Width \ 2
                lAll2.Left = panGraph.Location.X + panGraph.Width \ 2
                lAll2.Width = panGraph.Width \ 2
            Case 3
                lAll1.Visible = True
                lAll2.Visible = True
                lAll3.Visible = True
                lAll4.Visible = False
                lAll1.Left = panGraph.Location.X
                lAll1.Width = panGraph.Width \ 3
                lAll2.Left = panGraph.Location.X + panGraph.Width \ 3
                lAll2.Width = panGraph.Width \ 3
                lAll3.Left = panGraph.Location.X + 2 * (panGraph.Width \ 3)
                lAll3.Width = panGraph.Width \ 3
            Case 4
                lAll1.Visible = True
                lAll2.Visible = True
                lAll3.Visible = True
                lAll4.Visible = True
                lAll1.Left = panGraph.Location.X
                lAll1.Width = panGraph.Width \ 4
                lAll2.Left = panGraph.Location.X + panGraph.Width \ 4
                lAll2.Width = panGraph.Width \ 4
                lAll3.Left = panGraph.Location.X + 2 * (panGraph.Width \ 4)
                lAll3.Width = panGraph.Width \ 4
                lAll4.Left = panGraph.Location.X + 3 * (panGraph.Width \ 4)
                lAll4.Width = panGraph.Width \ 4
        End Select

        If mStato.mNumAllarmi > 0 Then
            For i = 0 To mStato.mNumAllarmi - 1
                Select Case i
                    Case 0
                        lAll1.BackColor = cGraphClass.IntToPen(mStato.mAllarmi(i).MyPen).Color
                        lAll1.Text = mStato.mAllarmi(i).Nome
                    Case 1
                        lAll2.BackColor = cGraphClass.IntToPen(mStato.mAllarmi(i).MyPen).Color
                        lAll2.Text = mStato.mAllarmi(i).Nome
                    Case 2
                        lAll3.BackColor = cGraphClass.IntToPen(mStato.mAllarmi(i).MyPen).Color
                        lAll3.Text = mStato.mAllarmi(i).Nome
                    Case 3
                        lAll4.BackColor = cGraphClass.IntToPen(mStato.mAllarmi(i).MyPen).Color
                        lAll4.Text = mStato.mAllarmi(i).Nome
                End Select
            Next
        End If

        ' In real-time mode the first update puts the crosshair 5 pixels from the right and 20
        ' from the bottom. Later updates keep it where its lines are, converted to plot
        ' coordinates. Outside real-time mode it is centred.
        If mRealTimeMode Then
            If mFirstTime Then
                mFirstTime = False
                DisegnaIndicatoreRT(panGraph.Width - 5, panGraph.Height - 20)
            Else
                Dim horX As Integer
                Dim horY As Integer

                horX = pBVertical.Left - panGraph.Left
                horY = pBHorizontal.Top - panGraph.Top

                DisegnaIndicatoreRT(horX, horY)
            End If
        Else
            DisegnaIndicatore(panGraph.Width \ 2, panGraph.Height \ 2)
        End If

    End Sub

#End Region

#Region "Crea Griglia"

    ''' <summary>
    ''' Moves the one-pixel crosshair lines to (iX, iY) in plot coordinates and shows each channel's
    ''' value at column iX and the time of that column.
    ''' </summary>
    Private Sub DisegnaIndicatore(ByVal iX As Integer, ByVal iY As Integer)

        ' In real-time mode without the database the crosshair lines are hidden and the readouts
        ' come from DisegnaGraficoRT, so nothing is updated here.
        If mRealTimeMode Then
            If Not mDb Then Exit Sub
        End If

        ' Positions outside the plot, e.g. while dragging past an edge, are ignored and leave the
        ' crosshair where it was.
        If iX < 0 Or iY < 0 Then Exit Sub
        If iX > panGraph.Width Or iY > panGraph.Height Then Exit Sub

        pBVertical.Width = 1
        pBVertical.Height = panGraph.Height
        pBHorizontal.Width = panGraph.Width
        pBHorizontal.Height = 1

        ' The crosshair is white on a black background and black on any other, so it stays
        ' visible.
        If mGraphClass.BackColor.ToArgb = Color.Black.ToArgb Then
            pBVertical.BackColor = Color.White
            pBHorizontal.BackColor = Color.White
        Else
            pBVertical.BackColor = Color.Black
            pBHorizontal.BackColor = Color.Black
        End If


        pBVertical.Location = New System.Drawing.Point(iX + panGraph.Left, panGraph.Top)
        pBHorizontal.Location = New System.Drawing.Point(panGraph.Left, iY + panGraph.Top)

        ' The no-sample marker blanks the readout instead of showing -10000.
        If mGraphClass.mValues(0, iX) = -10000 Then
            lCh1.Text = ""
        Else
            ' With ValoriEtichette on and a non-empty label list for the channel, the label text
            ' for the value is shown instead of the number.
            If mStato.mValoriEtichette And mStato.mEtichette(0).Tipi.Count > 0 Then
                lCh1.Text = mStato.mEtichette(0).Etichetta(mGraphClass.mValues(0, iX))
            Else
                lCh1.Text = mGraphClass.mValues(0, iX).ToString
            End If
        End If

        If mGraphClass.mValues(1, iX) = -10000 Then
            lCh2.Text = ""
        Else
            If mStato.mValoriEtichette And mStato.mEtichette(1).Tipi.Count > 0 Then
                lCh2.Text = mStato.mEtichette(1).Etichetta(mGraphClass.mValues(1, iX))
            Else
                lCh2.Text = mGraphClass.mValues(1, iX).ToString
            End If
        End If

        If mGraphClass.mValues(2, iX) = -10000 Then
            lCh3.Text = ""
        Else
            If mStato.mValoriEtichette And mStato.mEtichette(2).Tipi.Count > 0 Then
                lCh3.Text = mStato.mEtichette(2).Etichetta(mGraphClass.mValues(2, iX))
            Else
                lCh3.Text = mGraphClass.mValues(2, iX).ToString
            End If
        End If


        ' Column iX lies (width - iX) steps before the right edge, which is mDataFine. E.g. width
        ' 900, iX 450 and PassoSec 4 give mDataFine minus 1800 seconds.
        lData.Text = Format(mStato.mDataFine.AddSeconds(mGraphClass.PassoSec * (iX - panGraph.Width)), mDateFormat & " HH:mm:ss")

        ' PassoSec is the number of seconds one pixel column covers.
        lZoom.Text = mGraphClass.PassoSec & " Sec/Pixel"

    End Sub

    ''' <summary>
    ''' Replaces the plot with a fresh bitmap of the current size, discarding everything drawn
    ''' before, and lets the helper draw the grid on it.
    ''' </summary>
    Private Sub DisegnaGriglia()
        Dim gr As Graphics
        Dim bm As Bitmap

        bm = New Bitmap(panGraph.Width, panGraph.Height)
        Dim oldImage As Image = panGraph.Image
        panGraph.Image = bm
        If oldImage IsNot Nothing Then oldImage.Dispose()
        gr = Graphics.FromImage(panGraph.Image)
        mGraphClass.DisegnaGriglia(gr)

        gr.Dispose()
    End Sub

    ''' <summary>
    ''' MyClick is raised before the crosshair moves to the click.
    ''' </summary>
    Private Sub panGraph_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panGraph.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent MyClick()
            DisegnaIndicatoreRT(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Only moves while the left button is held, so dragging sweeps the crosshair across the plot.
    ''' </summary>
    Private Sub panGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panGraph.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DisegnaIndicatoreRT(e.X, e.Y)
        End If

    End Sub


#End Region

#Region "Zoom In"

    ''' <summary>
    ''' Lowers the scale factor by one, down to 1, and redraws the grid and traces. Unlike
    ''' Visualize, it does not rerun IntervalloTempo or DisegnaScala. At the limit nothing is
    ''' redrawn and True is returned.
    ''' </summary>
    Public Function ZoomIn() As Boolean
        Dim b As Boolean = True

        If mStato.mFattoreScala > 1 Then
            mStato.mFattoreScala -= 1

            DisegnaGriglia()
            b = DisegnaGrafico(False)

            mStato.mZoom = True

        End If

        Return (b)

    End Function

#End Region

#Region "Zoom Out"

    ''' <summary>
    ''' Raises the scale factor by one, up to 16, and redraws the grid and traces; at the limit
    ''' nothing is redrawn and True is returned.
    ''' </summary>
    Public Function ZoomOut() As Boolean
        Dim b As Boolean = True

        If mStato.mFattoreScala < 16 Then
            mStato.mFattoreScala += 1

            DisegnaGriglia()
            b = DisegnaGrafico(False)

            mStato.mZoom = True
        End If

        Return b

    End Function

#End Region

#Region "Next"

    ''' <summary>
    ''' Moves the window forward by its own length, e.g. 10:00 to 11:00 becomes 11:00 to 12:00, and
    ''' redraws.
    ''' </summary>
    Public Sub NextPage()

        mStato.mDataInizioUt = mStato.mDataFine
        mStato.mDataFineUt = mStato.mDataInizioUt.AddSeconds(DateDiff(DateInterval.Second, mStato.mDataInizio, mStato.mDataFine))
        mStato.mZoom = False
        Visualizza()

    End Sub

#End Region

#Region "Prev"

    ''' <summary>
    ''' DateDiff from end to start is negative, so the new start is the old start minus the window
    ''' length, e.g. 10:00 to 11:00 becomes 09:00 to 10:00.
    ''' </summary>
    Public Sub PreviousPage()

        mStato.mDataFineUt = mStato.mDataInizio
        mStato.mDataInizioUt = mStato.mDataFineUt.AddSeconds(DateDiff(DateInterval.Second, mStato.mDataFine, mStato.mDataInizio))
        mStato.mZoom = False
        Visualizza()

    End Sub

#End Region

#Region "Stampa"

    ''' <summary>
    ''' Shows the print dialog for a landscape page and prints only when the user confirms;
    ''' cancelling still returns True. Errors store the full exception text.
    ''' </summary>
    Public Function Print() As Boolean
        Dim MyPrint As System.Drawing.Printing.PageSettings = New System.Drawing.Printing.PageSettings
        Dim ris As DialogResult
        Dim Res As Boolean

        Res = True
        Try
            MyPrint.Landscape = True
            pdocGraph.DefaultPageSettings = MyPrint

            pDiaGraph.Document = pdocGraph
            ris = pDiaGraph.ShowDialog

            If ris = DialogResult.OK Then
                pdocGraph.Print()
            End If

        Catch ex As Exception
            Res = False
            mExMessage = ex.ToString
        End Try

        Return Res

    End Function

#End Region

#Region "Preview"

    ''' <summary>
    ''' Shows the preview dialog for a landscape page, sized to the bounds of the screen containing
    ''' point (0, 0).
    ''' </summary>
    Public Function PrintPreview() As Boolean
        Dim MyPrint As System.Drawing.Printing.PageSettings
        Dim Res As Boolean

        Res = True
        Try
            MyPrint = New System.Drawing.Printing.PageSettings
            MyPrint.Landscape = True
            pdocGraph.DefaultPageSettings = MyPrint

            ppDiaGraph.Document = pdocGraph

            ppDiaGraph.Bounds = System.Windows.Forms.Screen.GetBounds(New Point(0, 0))
            ppDiaGraph.ShowDialog()
        Catch ex As Exception
            Res = False
            mExMessage = ex.ToString
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Redraws with the value readouts hidden, captures the whole control into a bitmap, then
    ''' redraws normally so the screen is restored before the page is composed. The page gets the
    ''' title in 20-point bold at (75, 75) and the captured image at (75, 130), and there is only
    ''' one page.
    ''' </summary>
    Private Sub pdocGraph_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdocGraph.PrintPage
        Dim bm As Bitmap


        DisegnaGriglia()
        DisegnaGrafico(True)

        bm = New Bitmap(Me.Size.Width, Me.Size.Height)
        Me.DrawToBitmap(bm, Me.ClientRectangle)

        DisegnaGriglia()
        DisegnaGrafico(False)
        Using titleFont As New Font("Arial", 20, FontStyle.Bold)
            e.Graphics.DrawString(mTitoloStampa, titleFont, Brushes.Blue, 75, 75)
        End Using
        e.Graphics.DrawImage(bm, New Point(75, 130))
        bm.Dispose()
        e.HasMorePages = False
    End Sub

#End Region

#Region "Esporta"

    ''' <summary>
    ''' Public entry point for SalvaDati.
    ''' </summary>
    Public Function EsportaDati(ByVal InitialDir As String, ByVal tipo As CtlState.TIPO_ESPORTA, ByVal tiposalva As ClassiBase.cEsporta.TIPO_ESPORTA, ByVal NomeUtente As String) As Boolean
        EsportaDati = SalvaDati(InitialDir, tipo, tiposalva, NomeUtente)
    End Function

    ''' <summary>
    ''' Builds a report from the graph report template, fills it through PopolaCollection, and hands
    ''' it to cEsporta to write a file named Trend under InitialDir. The directory used is kept in
    ''' ExportDir. The export is attempted even when filling failed, and the report is closed and
    ''' disposed afterwards.
    ''' </summary>
    Private Function SalvaDati(ByVal InitialDir As String, ByVal tipo As CtlState.TIPO_ESPORTA, ByVal tiposalva As ClassiBase.cEsporta.TIPO_ESPORTA, ByVal NomeUtente As String) As Boolean
        Dim mySave As cEsporta
        Dim crAll As crGraph
        Dim dsExp As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim Res As Boolean
        Dim MyIsInt As Boolean

        Res = True

        MyIsInt = False

        ' EXCEL fills records with Single values. Any other type fills string records that can
        ' show label text.
        If tiposalva = ClassiBase.cEsporta.TIPO_ESPORTA.EXCEL Then
            MyIsInt = True
        End If

        mySave = New cEsporta
        crAll = New crGraph
        dsExp = crAll
        With dsExp
            ' Column headings come from the language texts, set as formula text before the data is
            ' attached.
            .DataDefinition.FormulaFields("Tempo1").Text = mTempo1
            .DataDefinition.FormulaFields("Valore1").Text = mValore1
            .DataDefinition.FormulaFields("Tempo2").Text = mTempo2
            .DataDefinition.FormulaFields("Valore2").Text = mValore2
            .DataDefinition.FormulaFields("Tempo3").Text = mTempo3
            .DataDefinition.FormulaFields("Valore3").Text = mValore3

            Res = PopolaCollection(dsExp, tipo, NomeUtente, MyIsInt)

            mySave.TipoEsporta = tiposalva
            mySave.MyReportDocument = dsExp
            mySave.FileName = "Trend"
            If mySave.EsportaWindows(InitialDir) Then
                mExportDir = mySave.ExportDirectory
            Else
                Res = False
                mExMessage = mySave.ExMessage
            End If
            ' Row lists are emptied after every export, whether it succeeded or not.
            mExpData.Clear()
            mExpDataInt.Clear()
        End With
        crAll.Close()
        crAll.Dispose()
        SalvaDati = Res
    End Function

    ''' <summary>
    ''' Reads every sample of the chosen channels, optionally limited to the shown window, ordered
    ''' by time. It lays them out as report rows where each channel fills its own Tempo/Valore
    ''' column pair from the top down. Then it sets the report summary and data source. It returns
    ''' False with ExMessage on failure.
    ''' </summary>
    Private Function PopolaCollection(ByVal crAll As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal tipo As CtlState.TIPO_ESPORTA, ByVal NomeUtente As String, ByVal iIsInt As Boolean) As Boolean
        Dim ds As DataSet
        Dim da As SqlClient.SqlDataAdapter
        Dim cmd As SqlClient.SqlCommand

        Dim dr As DataRow
        Dim mExpReg As cRecRep
        Dim mExpRegInt As cRecRepInt

        mExpData = New List(Of cRecRep)
        mExpDataInt = New List(Of cRecRepInt)

        mExpReg = New cRecRep
        mExpRegInt = New cRecRepInt

        Dim i As Integer
        ' Next 1-based row number for each channel; channels fill their columns independently of
        ' each other.
        Dim inparm(2) As Integer
        Dim MyIndex As Integer
        Dim MyEnum As IEnumerator

        Dim FiltroNomi, FiltroTempo, StrSQL As String

        Dim Res As Boolean

        Dim InizioEx, FineEx As Date
        Dim InizioEx2, FineEx2 As String

        Dim Parametri As String

        inparm(0) = 1
        inparm(1) = 1
        inparm(2) = 1

        MyIndex = 0
        ' Only TE_VIS sets the window, and only TE_VIS uses these values in the report comments.
        InizioEx = Nothing
        FineEx = Now
        FiltroTempo = ""
        FiltroNomi = ""
        Res = True
        Using cnn As New SqlClient.SqlConnection(ConnStr)

            Try
                cnn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                ' The result has not been assigned yet, so leaving here returns False, and the
                ' Using still closes the connection.
                Exit Function
            End Try

            Try
                cmd = cnn.CreateCommand()

                Select Case tipo
                    Case CtlState.TIPO_ESPORTA.TE_TUTTO
                        FiltroTempo = ""
                    Case CtlState.TIPO_ESPORTA.TE_VIS
                        InizioEx = mStato.mDataInizio
                        FineEx = mStato.mDataFine
                        InizioEx2 = Format(InizioEx, "yyyy-dd-MM HH:mm:ss") : InizioEx2 = Replace(InizioEx2, ".", ":")
                        FineEx2 = Format(FineEx, "yyyy-dd-MM HH:mm:ss") : FineEx2 = Replace(FineEx2, ".", ":")

                        cmd.Parameters.Add(New SqlClient.SqlParameter("@Inizio", Data.SqlDbType.NVarChar))
                        cmd.Parameters("@Inizio").Value = InizioEx2
                        cmd.Parameters.Add(New SqlClient.SqlParameter("@Fine", Data.SqlDbType.NVarChar))
                        cmd.Parameters("@Fine").Value = FineEx2

                        ' Time of each sample is TempoInizio plus
                        ' TempoCampionamento*(IndiceBlocco-1) seconds, e.g. a block starting
                        ' 10:00:00 with 5 s sampling puts sample 3 at 10:00:10; only samples
                        ' inside the window are kept.
                        FiltroTempo = " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>=@Inizio and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<=@Fine "
                End Select

                ' With no channels it returns True at once, without setting the report summary or
                ' data source.
                Select Case mStato.mNumCanali
                    Case 0
                        Return Res
                    Case 1
                        If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                            ' The channel filter is placed in the join's ON clause and ends with
                            ' "And" so the block-number match follows it.
                            FiltroNomi = "IDCanale=@Nome0 And "
                        Else
                            FiltroNomi = "Indirizzo=@Ind0 And NumCanale=@Num0 and "
                        End If
                    Case 2
                        If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                            FiltroNomi = "((IDCanale=@Nome0) or (IDCanale=@Nome1)) And "
                        Else
                            FiltroNomi = "((Indirizzo=@Ind0 and NumCanale=@Num0) or (Indirizzo=@Ind1 and NumCanale=@Num1)) And "
                        End If
                    Case 3
                        If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                            FiltroNomi = "((IDCanale=@Nome0) or (IDCanale=@Nome1) or (IDCanale=@Nome2)) And "
                        Else
                            FiltroNomi = "((Indirizzo=@Ind0 and NumCanale=@Num0) or (Indirizzo=@Ind1 and NumCanale=@Num1) or (Indirizzo=@Ind2 and NumCanale=@Num2)) And "
                        End If
                End Select

                ' Parameters are numbered like the placeholders in the filter, @Nome0 to @Nome2 or
                ' @Ind0/@Num0 to @Ind2/@Num2.
                For i = 0 To mStato.mNumCanali - 1
                    If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                        cmd.Parameters.Add(New SqlClient.SqlParameter("@Nome" & i, Data.SqlDbType.NVarChar))
                        cmd.Parameters("@Nome" & i).Value = mStato.mCanali(i).Nome
                    Else
                        cmd.Parameters.Add(New SqlClient.SqlParameter("@Ind" & i, Data.SqlDbType.NVarChar))
                        cmd.Parameters("@Ind" & i).Value = mStato.mCanali(i).Indirizzo
                        cmd.Parameters.Add(New SqlClient.SqlParameter("@Num" & i, Data.SqlDbType.Int))
                        cmd.Parameters("@Num" & i).Value = mStato.mCanali(i).NumCanale
                    End If
                Next

                If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                    ' Each row carries the sample time, its value and the channel key; ordering by
                    ' time keeps each channel's column in time order.
                    StrSQL = "select Tempo = dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio), Valore, IDCanale " _
                                & " from Blocchi inner join Misure on " & FiltroNomi & " Blocchi.NumBlocco=Misure.NumBlocco " & FiltroTempo _
                                & " order by Tempo"
                Else
                    StrSQL = "select Tempo = dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio), Valore, Indirizzo, NumCanale " _
                                    & " from Blocchi inner join Misure on " & FiltroNomi & " Blocchi.NumBlocco=Misure.NumBlocco " & FiltroTempo _
                                    & " order by Tempo"
                End If

                cmd.CommandText = StrSQL

                ds = New DataSet
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(ds, "DatiEx")
                MyEnum = ds.Tables("DatiEx").Rows.GetEnumerator
                While MyEnum.MoveNext
                    dr = CType(MyEnum.Current, DataRow)
                    ' Finds which channel the row belongs to by trimmed key; if none matches,
                    ' MyIndex keeps the value from the previous row.
                    For i = 0 To mStato.mNumCanali - 1
                        If mStato.mTipoCerca = CtlState.TIPO_CERCA.TC_IDCAN Then
                            If dr("IDCanale").ToString.Trim = mStato.mCanali(i).Nome Then
                                MyIndex = i
                                Exit For
                            End If
                        ElseIf dr("Indirizzo").ToString.Trim = mStato.mCanali(i).Indirizzo And dr("NumCanale").ToString.Trim = CStr(mStato.mCanali(i).NumCanale) Then
                            MyIndex = i
                            Exit For
                        End If
                    Next
                    ' If the channel's next row does not exist yet a new record is made, otherwise
                    ' the existing record is filled in. E.g. channel 0 with 3 samples and channel
                    ' 1 with 5 give 5 rows, and rows 4 and 5 hold only Tempo2 and Valore2.
                    If iIsInt Then
                        If inparm(MyIndex) > mExpDataInt.Count Then
                            mExpRegInt = New cRecRepInt
                        Else
                            mExpRegInt = mExpDataInt.Item(inparm(MyIndex) - 1)
                        End If

                        Select Case MyIndex
                            Case 0
                                mExpRegInt.Tempo1 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                mExpRegInt.Valore1 = CType(dr.Item("Valore"), Single)

                            Case 1
                                mExpRegInt.Tempo2 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                mExpRegInt.Valore2 = CType(dr.Item("Valore"), Single)
                            Case 2
                                mExpRegInt.Tempo3 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                mExpRegInt.Valore3 = CType(dr.Item("Valore"), Single)
                        End Select

                        ' A record is added only when it was created for this row, so a row shared
                        ' by several channels appears once.
                        If inparm(MyIndex) > mExpDataInt.Count Then
                            mExpDataInt.Add(mExpRegInt)
                        End If
                    Else
                        If inparm(MyIndex) > mExpData.Count Then
                            mExpReg = New cRecRep
                        Else
                            mExpReg = mExpData.Item(inparm(MyIndex) - 1)
                        End If
                        Select Case MyIndex
                            Case 0
                                mExpReg.Tempo1 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                ' With ReportEtichette on and a non-empty label list, the exported
                                ' value is the label text instead of the number.
                                If mStato.mReportEtichette And mStato.mEtichette(0).Tipi.Count > 0 Then
                                    mExpReg.Valore1 = mStato.mEtichette(0).Etichetta(CType(dr.Item("Valore"), Single))
                                Else
                                    mExpReg.Valore1 = dr.Item("Valore").ToString
                                End If
                            Case 1
                                mExpReg.Tempo2 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                If mStato.mReportEtichette And mStato.mEtichette(1).Tipi.Count > 0 Then
                                    mExpReg.Valore2 = mStato.mEtichette(1).Etichetta(CType(dr.Item("Valore"), Single))
                                Else
                                    mExpReg.Valore2 = dr.Item("Valore").ToString
                                End If
                            Case 2
                                mExpReg.Tempo3 = Format(CType(dr.Item("Tempo"), Date), mDateFormat & " HH:mm:ss")
                                If mStato.mReportEtichette And mStato.mEtichette(2).Tipi.Count > 0 Then
                                    mExpReg.Valore3 = mStato.mEtichette(2).Etichetta(CType(dr.Item("Valore"), Single))
                                Else
                                    mExpReg.Valore3 = dr.Item("Valore").ToString
                                End If
                        End Select

                        If inparm(MyIndex) > mExpData.Count Then
                            mExpData.Add(mExpReg)
                        End If
                    End If
                    ' Moves this channel to its next row.
                    inparm(MyIndex) += 1
                End While

            Catch ex As Exception
                mExMessage = ex.Message
                Res = False
                Exit Function
            End Try
        End Using

        ' Builds the report comments, e.g. "Dal <start> al <end>, Trend 1: P1 (bar) , Trend 2: P2
        ' "; the unit in brackets is left out when empty.
        Parametri = ""
        If tipo = CtlState.TIPO_ESPORTA.TE_VIS Then
            Parametri = mDal & Format(InizioEx, mDateFormat & " HH:mm:ss") & mAl & Format(FineEx, mDateFormat & " HH:mm:ss")
        End If
        For i = 0 To mStato.mNumCanali - 1
            If Parametri <> "" Then
                Parametri = Parametri & ", "
            End If

            If mStato.mCanali(i).Unita = "" Then
                Parametri = Parametri & "Trend " & i + 1 & ": " & mStato.mCanali(i).Nome & " "
            Else
                Parametri = Parametri & "Trend " & i + 1 & ": " & mStato.mCanali(i).Nome & " (" & mStato.mCanali(i).Unita & ") "
            End If

        Next

        crAll.SummaryInfo.ReportComments = Parametri
        crAll.SummaryInfo.ReportAuthor = mUserRep & NomeUtente
        crAll.SummaryInfo.ReportTitle = "Ralravik Telecontrollo - Trend"

        ' The data source matches the list that was filled: Single values for Excel, text values
        ' otherwise.
        If iIsInt Then
            crAll.SetDataSource(mExpDataInt)
        Else
            crAll.SetDataSource(mExpData)
        End If


        PopolaCollection = Res
    End Function

#End Region

#Region "ricerca"

    ''' <summary>
    ''' Returns the index of the first channel with this name, or 0 when none matches, so 0 does not
    ''' tell a match on channel 0 from no match.
    ''' </summary>
    Private Function CercaCanaleNome(ByVal iStr As String) As Integer

        Dim i As Integer

        CercaCanaleNome = 0

        If mStato.mNumCanali > 0 Then
            For i = 0 To mStato.mNumCanali
                If Me.Canali(i).Nome = iStr Then
                    CercaCanaleNome = i
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first channel with this address and number, or 0 when none matches.
    ''' </summary>
    Private Function CercaCanaleIndirizzo(ByVal iInd As String, ByVal iNum As Integer) As Integer

        Dim i As Integer
        CercaCanaleIndirizzo = 0
        If mStato.mNumCanali > 0 Then
            For i = 0 To mStato.mNumCanali
                With Me.Canali(i)
                    If .Indirizzo = iInd And Me.Canali(i).NumCanale = iNum Then
                        CercaCanaleIndirizzo = i
                        Exit For
                    End If
                End With
            Next
        End If

    End Function

#End Region

#Region "Real Time Mode"

    ''' <summary>
    ''' Starts real-time mode: Interval is in seconds, Db selects database reload or pushed values,
    ''' and iScaleFactor greater than 0 forces the scale factor. Otherwise the factor is derived
    ''' from tCampMin. It redraws once, puts the crosshair at the corner and starts Timer1.
    ''' </summary>
    Public Sub AvviaRealTimeMode(ByVal Interval As Integer, ByVal tCampMin As Integer, ByVal Db As Boolean, ByVal iScaleFactor As Integer)

        mInterval = Interval
        ' Timer1 fires four times per interval, e.g. Interval 10 gives 2500 ms, so a step is taken
        ' at most a quarter interval late.
        Timer1.Interval = mInterval * 1000 \ 4
        mDb = Db
        mRealTimeMode = True

        ' Without the database there is no value table to read, so the crosshair lines are hidden.
        If Not mDb Then
            pBVertical.Visible = False
            pBHorizontal.Visible = False
        End If

        If iScaleFactor > 0 Then
            mStato.mFattoreScala = iScaleFactor
        Else
            mStato.mFattoreScala = 1
            For i As Integer = 1 To 16
                ' Walks mRappSecPix from index 15 down to 0 and takes the first entry not above
                ' tCampMin\5, e.g. tCampMin 60 compares 12. The factor becomes that index plus 1,
                ' and stays 1 if no entry qualifies.
                If tCampMin \ 5 >= cGraphClass.mRappSecPix(16 - i) Then
                    mStato.mFattoreScala = 16 - i + 1
                    Exit For
                End If
            Next i
        End If

        ' These starting values make the first scrolled column draw a vertical line and no
        ' horizontal dots, since mPatternHor wraps from 6 to 0 after that column.
        mPatternHor = 5
        mPatternVer = panGraph.Size.Width \ 9
        mStato.mZoom = True
        ' The window ends now, and the first step comes one interval later because mLastTime
        ' starts at now.
        mStato.mDataFineUt = Format(Now, mDateFormat & " HH:mm:ss")
        mLastTime = Format(Now, mDateFormat & " HH:mm:ss")

        Visualizza()
        DisegnaIndicatoreRT(panGraph.Width - 5, panGraph.Height - 20)

        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Stops real-time mode and shows the crosshair lines again; the last picture stays as drawn.
    ''' </summary>
    Public Sub FermaRealTimeMode()

        mRealTimeMode = False
        pBVertical.Visible = True
        pBHorizontal.Visible = True
        Timer1.Enabled = False

    End Sub

    ''' <summary>
    ''' Timer1 is off while the step runs and is switched back on in Finally, even after an error,
    ''' so a slow redraw never overlaps the next tick. Errors are ignored.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Try
            If mLastTime.AddSeconds(mInterval) <= Now Then
                mLastTime = mLastTime.AddSeconds(mInterval)
                Dim VisRT As New VisualizzaRTDelegate(AddressOf VisualizzaRT)
                MyBase.Invoke(VisRT)
            End If

        Catch ex As Exception
        Finally
            Timer1.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Polling version of the timer step, checking every 100 ms; it never returns, so running it on
    ''' the control's own thread would block it.
    ''' </summary>
    Private Sub Esegui()
        While True
            If mLastTime.AddSeconds(mInterval) <= Now Then
                mLastTime = mLastTime.AddSeconds(mInterval)
                Dim VisRT As New VisualizzaRTDelegate(AddressOf VisualizzaRT)
                MyBase.Invoke(VisRT)
            End If
            System.Threading.Thread.Sleep(100)
        End While
    End Sub


    ''' <summary>
    ''' With the database, moves the window end to now and reloads everything. Without it, scrolls
    ''' the plot one pixel and plots the pushed values. It always returns True.
    ''' </summary>
    Private Function VisualizzaRT() As Boolean
        Dim b As Boolean = True

        If mDb Then
            mStato.mDataFineUt = Format(Now, mDateFormat & " HH:mm:ss")

            Visualizza()
        Else
            DisegnaGrigliaRT()
            DisegnaGraficoRT()
        End If

        Return b
    End Function

    ''' <summary>
    ''' Shifts the plot one pixel left and draws the new right-hand column of the grid, so the
    ''' picture scrolls one column per real-time step.
    ''' </summary>
    Private Sub DisegnaGrigliaRT()
        Dim mWhite As Brush = Brushes.White
        Dim dx, y, j As Integer
        Dim dy As Double
        Dim img As Image
        Dim iAltezza, iLarghezza As Integer
        Dim gr As Graphics
        Dim bm As Bitmap

        img = panGraph.Image

        bm = New Bitmap(panGraph.Width, panGraph.Height)
        panGraph.Image = bm
        gr = Graphics.FromImage(panGraph.Image)
        gr.Clear(Color.Black)

        ' The old bitmap is copied one pixel to the left onto the new one and only then disposed.
        gr.DrawImage(img, New Point(-1, 0))
        img.Dispose()
        iAltezza = panGraph.Size.Height
        iLarghezza = panGraph.Size.Width
        dy = iAltezza / 10
        mPenGrid.Width = 0.7
        mPenGrid.DashStyle = Drawing2D.DashStyle.Dash
        mPenGrid.DashPattern = New Single() {3, 3}


        y = dy
        ' Horizontal grid dots go at the nine tenths of the height on three of every six columns,
        ' giving a dashed line that scrolls with the data.
        If mPatternHor < 3 Then
            For j = 1 To 9
                gr.FillRectangle(mPenGrid.Brush, iLarghezza - 1, y, 1, 1)
                y = (j + 1) * dy
            Next
        End If
        mPatternHor += 1
        If mPatternHor > 5 Then mPatternHor = 0

        dx = iLarghezza \ 9
        ' A vertical grid line is drawn every width\9 columns, e.g. every 100 columns on a
        ' 900-pixel plot.
        If mPatternVer = dx Then
            gr.DrawLine(mPenGrid, iLarghezza - 1, 1, iLarghezza - 1, iAltezza)
        End If

        ' One column before each vertical line the current date and time are written 53 pixels
        ' from the right edge. On plots narrower than 600 pixels this happens at every other line.
        If mPatternVer = dx - 1 Then
            If panGraph.Width < 600 Then
                mDrawLabel = Not mDrawLabel
            End If
            If mDrawLabel Then
                Using labelFont As New Font("Arial", 10)
                    gr.DrawString(Format(Now, mDateFormat), labelFont, mWhite, iLarghezza - 53, CInt(dy * 9) - 15)
                    gr.DrawString(Format(Now, "HH:mm:ss"), labelFont, mWhite, iLarghezza - 53, CInt(dy * 9) + 1)
                End Using
            End If
        End If


        mPatternVer += 1

        If mPatternVer > dx Then
            mPatternVer = 1
        End If

        gr.Dispose()
    End Sub


    ''' <summary>
    ''' Plots the pushed value of each channel in the rightmost column, joined to its previous
    ''' value, and updates the value readouts.
    ''' </summary>
    Private Sub DisegnaGraficoRT()
        Dim gr As Graphics
        Dim i As Integer
        Dim cord(2) As Integer
        Dim dy As Double
        Dim iAltezza, iLarghezza As Integer

        iAltezza = panGraph.Size.Height
        iLarghezza = panGraph.Size.Width

        ' Pixels per unit of the scale, e.g. height 500 with ScaleTop 100 and ScaleBottom 0 gives
        ' 5, so value 40 is drawn at y = 500 - 40*5 = 300.
        dy = panGraph.Height / (mStato.mScaleTop - mStato.mScaleBottom)
        gr = Graphics.FromImage(panGraph.Image)

        For i = 0 To mStato.mNumCanali - 1

            If mValuesRT(i) > -10000 Then
                If mValuesRTOld(i) > -10000 Then
                    cord(0) = panGraph.Height - (mValuesRT(i) - mStato.mScaleBottom) * dy
                    cord(1) = panGraph.Height - (mValuesRTOld(i) - mStato.mScaleBottom) * dy
                    ' A one-pixel-wide segment from the previous value in the second-to-last
                    ' column to the new one in the last column keeps the trace continuous.
                    gr.DrawLine(cGraphClass.IntToPen(mStato.mCanali(i).MyPen), iLarghezza - 2, cord(1), iLarghezza - 1, cord(0))
                Else
                    cord(0) = panGraph.Height - (mValuesRT(i) - mStato.mScaleBottom) * dy
                    ' With no previous value, e.g. right after a gap, a single pixel starts the
                    ' trace.
                    gr.FillRectangle(cGraphClass.IntToPen(mStato.mCanali(i).MyPen).Brush, iLarghezza - 1, cord(0), 1, 1)
                End If
            End If
            ' The previous value is updated even when there is no new one, so a gap breaks the
            ' trace.
            mValuesRTOld(i) = mValuesRT(i)
        Next

        gr.Dispose()

        ' Readouts follow the same rules as DisegnaIndicatore, using the pushed values instead of
        ' mValues.
        If mValuesRT(0) = -10000 Then
            lCh1.Text = ""
        Else
            If mStato.mValoriEtichette And mStato.mEtichette(0).Tipi.Count > 0 Then
                lCh1.Text = mStato.mEtichette(0).Etichetta(mValuesRT(0))
            Else
                lCh1.Text = mValuesRT(0).ToString
            End If
        End If

        If mValuesRT(1) = -10000 Then
            lCh2.Text = ""
        Else
            If mStato.mValoriEtichette And mStato.mEtichette(1).Tipi.Count > 0 Then
                lCh2.Text = mStato.mEtichette(1).Etichetta(mValuesRT(1))
            Else
                lCh2.Text = mValuesRT(1).ToString
            End If
        End If

        If mValuesRT(2) = -10000 Then
            lCh3.Text = ""
        Else
            If mStato.mValoriEtichette And mStato.mEtichette(2).Tipi.Count > 0 Then
                lCh3.Text = mStato.mEtichette(2).Etichetta(mValuesRT(2))
            Else
                lCh3.Text = mValuesRT(2).ToString
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Every resize redraws the whole graph through MyResize.
    ''' </summary>
    Private Sub CtlGrafico_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        MyResize()
    End Sub

    ''' <summary>
    ''' After the redraw, real-time mode puts the crosshair at the corner and restarts the grid
    ''' pattern, the window end and the label toggle, since the old column counts do not fit the new
    ''' width.
    ''' </summary>
    Private Sub MyResize()
        Visualizza()

        If mRealTimeMode Then

            DisegnaIndicatoreRT(panGraph.Width - 5, panGraph.Height - 20)

            mPatternHor = 5
            mPatternVer = panGraph.Size.Width \ 9
            mStato.mDataFineUt = Now

            mDrawLabel = True


        End If

    End Sub

    ''' <summary>
    ''' Calls DisegnaIndicatore under the mutex so only one crosshair update runs at a time. Errors
    ''' are ignored, and the mutex is released in Finally so a failure cannot leave it held.
    ''' </summary>
    Private Sub DisegnaIndicatoreRT(ByVal ix As Integer, ByVal iy As Integer)
        mMutexInd.WaitOne()
        Try
            DisegnaIndicatore(ix, iy)
        Catch ex As Exception
        Finally
            mMutexInd.ReleaseMutex()
        End Try
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so it has to run before any member here
    ''' touches them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub



End Class
