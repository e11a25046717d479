' Computes summary statistics (sample count, minimum, maximum, mean, standard deviation and
' variance) for one input channel over a time window, read from a history database, and shows them
' in labels. It also points an image at a histogram handler. Settings are kept in ViewState, so
' they survive postbacks. Calcola must run first: it fills the labels, and Esporta later reads
' them back through PopolaCollection to build a report data source, either numeric rows or text
' rows. Failures are reported through a False return value and ExMessage. UpdateLanguage swaps the
' default captions for translated ones.
Imports ClassiBase
Imports ConfigurazioneCanali
Imports System.Data.SqlClient
Imports ModuloStatistiche

Partial Class StatCtl
    Inherits System.Web.UI.UserControl
    Implements ILanguage

    ''' <summary>
    ''' Reloaded from the configuration database on each Calcola call; it supplies the unit and the
    ''' number of decimals for the selected channel.
    ''' </summary>
    Private mListaIngressi As New cListaIngressi
    ''' <summary>
    ''' Both lists are rebuilt by PopolaCollection, but only one of them is filled per export, and
    ''' both are cleared once Esporta finishes.
    ''' </summary>
    Private mExpData As List(Of cStatRepStr)
    Private mExpDataInt As List(Of cStatRep)
    ''' <summary>
    ''' Read once, when the control is constructed, from the thread culture at that moment; for
    ''' example "dd/MM/yyyy" becomes "dd/MM/yy" for the report subtitle.
    ''' </summary>
    Private mDateFormat As String = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")

    ''' <summary>
    ''' The single quotes make each caption a string literal when Esporta assigns it as report
    ''' formula text, so translations must keep them.
    ''' </summary>
    Private mNumCampioniStr As String = "'Numero Campioni'"
    Private mMinimoStr As String = "'Minimo'"
    Private mMassimoStr As String = "'Massimo'"
    Private mMediaStr As String = "'Media'"
    Private mDevStdStr As String = "'Deviazione Standard'"
    Private mVarianzaStr As String = "'Varianza'"
    Private mStatisticheStr As String = "Statistiche"
    ''' <summary>
    ''' Placeholders: {0} is the input, {1} the start time and {2} the end time; a translation must
    ''' keep all three.
    ''' </summary>
    Private mSottotitolo As String = "Ingresso {0}, dal {1} al {2}"
    Private mUserRep As String = "UTENTE: "

    ''' <summary>
    ''' Holds the last error message from Calcola or Esporta, and is empty when none has been set.
    ''' </summary>
    Public Property ExMessage() As String
        Get
            Dim obj As Object = Me.ViewState("ExMessage")
            If obj Is Nothing Then
                Return ""
            Else
                Return obj.ToString
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("ExMessage") = value
        End Set
    End Property
    ''' <summary>
    ''' Connection to the history database; Calcola replaces the default archive name inside it with
    ''' Archivio, so Archivio only has an effect if this string contains that name.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Dim obj As Object = Me.ViewState("ConnectionString")
            If obj Is Nothing Then
                Return ""
            Else
                Return obj.ToString
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("ConnectionString") = value
        End Set
    End Property
    Public Property ConnectionStringConf() As String
        Get
            Dim obj As Object = Me.ViewState("ConnectionStringConf")
            If obj Is Nothing Then
                Return ""
            Else
                Return obj.ToString
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("ConnectionStringConf") = value
        End Set
    End Property
    Public Property Ingresso() As String
        Get
            Dim obj As Object = Me.ViewState("Ingresso")
            If obj Is Nothing Then
                Return ""
            Else
                Return obj.ToString
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("Ingresso") = value
        End Set
    End Property
    ''' <summary>
    ''' The default is computed on every read while unset, so two reads can return different times;
    ''' Fine behaves the same way.
    ''' </summary>
    Public Property Inizio() As Date
        Get
            Dim obj As Object = Me.ViewState("Inizio")
            If obj Is Nothing Then
                Return Now.AddDays(-1)
            Else
                Return CDate(obj)
            End If
        End Get
        Set(ByVal value As Date)
            Me.ViewState("Inizio") = value
        End Set
    End Property
    Public Property Fine() As Date
        Get
            Dim obj As Object = Me.ViewState("Fine")
            If obj Is Nothing Then
                Return Now
            Else
                Return CDate(obj)
            End If
        End Get
        Set(ByVal value As Date)
            Me.ViewState("Fine") = value
        End Set
    End Property
    ''' <summary>
    ''' The default equals the text that Calcola replaces in ConnectionString, so leaving it unset
    ''' keeps the connection string unchanged.
    ''' </summary>
    Public Property Archivio() As String
        Get
            Dim obj As Object = Me.ViewState("Archivio")
            If obj Is Nothing Then
                Return "CEAMTF"
            Else
                Return obj.ToString
            End If
        End Get
        Set(ByVal value As String)
            Me.ViewState("Archivio") = value
        End Set
    End Property

    ''' <summary>
    ''' MinDistr, MaxDistr, IntDistr and AmpInt are used only as parameters in the histogram image
    ''' URL.
    ''' </summary>
    Public Property MinDistr() As Single
        Get
            Dim obj As Object = Me.ViewState("MinDistr")
            If obj Is Nothing Then
                Return -50
            Else
                Return CType(obj, Single)
            End If
        End Get
        Set(ByVal val As Single)
            Me.ViewState("MinDistr") = val
        End Set
    End Property
    Public Property MaxDistr() As Single
        Get
            Dim obj As Object = Me.ViewState("MaxDistr")
            If obj Is Nothing Then
                Return 50
            Else
                Return CType(obj, Single)
            End If
        End Get
        Set(ByVal val As Single)
            Me.ViewState("MaxDistr") = val
        End Set
    End Property
    Public Property IntDistr() As Integer
        Get
            Dim obj As Object = Me.ViewState("IntDistr")
            If obj Is Nothing Then
                Return 10
            Else
                Return CType(obj, Integer)
            End If
        End Get
        Set(ByVal val As Integer)
            Me.ViewState("IntDistr") = val
        End Set
    End Property
    Public Property AmpInt() As Single
        Get
            Dim obj As Object = Me.ViewState("AmpInt")
            If obj Is Nothing Then
                Return 10
            Else
                Return CType(obj, Single)
            End If
        End Get
        Set(ByVal val As Single)
            Me.ViewState("AmpInt") = val
        End Set
    End Property

    ''' <summary>
    ''' Returns False and sets ExMessage if the connection fails to open or the query fails; in that
    ''' case the labels and the image keep whatever they held before.
    ''' </summary>
    Public Function Calcola() As Boolean

        Dim tot As Long

        Calcola = True
        With mListaIngressi
            .ConnectionString = ConnectionStringConf
            .CaricaDati()
        End With

        ' The Using block disposes the connection even on the Exit Function paths inside it.
        Using ConnectionStorico As New SqlConnection(ConnectionString.Replace("CEAMTF", Archivio))
            Try
                ConnectionStorico.Open()
            Catch ex As Exception
                ExMessage = ex.Message
                Calcola = False
                Exit Function
            End Try
            Try
                Dim sda As SqlDataAdapter
                Dim ds As DataSet
                Dim StringaSql As String
                Dim condizione As String
                Dim dal As String
                Dim al As String

                ds = New DataSet
                ' Joins each measurement to its block by block number and limits the rows to the
                ' channel passed as a parameter.
                StringaSql = "select Count=count(*), Media=Avg(Valore), Minimo=Min(Valore), Massimo=Max(Valore), DevSt=stdev(Valore), Var=var(Valore) from misure inner join Blocchi on misure.numblocco=blocchi.numblocco and IDCanale=@IDCanale"
                ' In a custom format ":" is the culture's time separator, so Replace turns a "."
                ' separator back into colons for the SQL date literal.
                dal = Inizio.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                al = Fine.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                ' Each sample's time is its block's start plus the sampling interval times (index
                ' − 1) seconds; for example, a block starting at 10:00:00 with a 5 s interval puts
                ' index 3 at 10:00:10. Both bounds are inclusive.
                condizione = " and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>='" & dal & "' and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<='" & al & "' "
                StringaSql &= condizione
                sda = New SqlDataAdapter(StringaSql, ConnectionStorico)
                sda.SelectCommand.Parameters.AddWithValue("@IDCanale", Ingresso)
                sda.Fill(ds, "Statistiche")
                tot = 0
                ' An aggregate query without GROUP BY returns a single row, so Exit For only ends
                ' the loop after it; with no matching samples, Count is 0 and the other columns
                ' are NULL, which leaves those labels empty.
                For Each row As DataRow In ds.Tables("Statistiche").Rows()
                    ' If the channel is missing from the configuration list, the error is caught
                    ' below and Calcola returns False.
                    With CType(mListaIngressi.Tipi(Ingresso), cMainIngresso)
                        If IsDBNull(row("Massimo")) Then
                            lMaxVal.Text = ""
                        Else
                            lMaxVal.Text = row("Massimo").ToString.Trim & " " & .UM
                        End If

                        If IsDBNull(row("Minimo")) Then
                            lMinVal.Text = ""
                        Else
                            lMinVal.Text = row("Minimo").ToString.Trim & " " & .UM
                        End If
                        ' tot stays 0 when no row is read, and it is passed to the histogram
                        ' handler.
                        tot = CLng(row("Count"))
                        lCampVal.Text = tot.ToString

                        If IsDBNull(row("Media")) Then
                            lMediaVal.Text = ""
                        Else
                            lMediaVal.Text = FormatNumber(CDbl(row("Media")), .Decimali) & " " & .UM
                        End If

                        If IsDBNull(row("DevSt")) Then
                            lDevVal.Text = ""
                        Else
                            lDevVal.Text = FormatNumber(CDbl(row("DevSt")), .Decimali) & " " & .UM
                        End If

                        If IsDBNull(row("Var")) Then
                            lVarVal.Text = ""
                        Else
                            ' Variance gets no unit appended, unlike the other values.
                            lVarVal.Text = FormatNumber(CDbl(row("Var")), .Decimali)
                        End If
                    End With
                    Exit For
                Next
                ' Dates travel as ToBinary values, so the handler can rebuild the exact DateTime;
                ' the image's own height and width are sent so the histogram is drawn at its
                ' display size.
                Image1.ImageUrl = "~/Handlers/Isto.ashx?Input=" & Server.UrlEncode(Ingresso) & "&Inizio=" & Inizio.ToBinary.ToString & "&Fine=" & Fine.ToBinary.ToString & "&Min=" & MinDistr & "&Max=" & MaxDistr & "&Int=" & IntDistr & "&Amp=" & AmpInt & "&Archivio=" & Archivio & "&Tot=" & tot & "&Height=" & Image1.Height.Value & "&Width=" & Image1.Width.Value
            Catch ex As Exception
                Calcola = False
                ExMessage = ex.Message
                Exit Function
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads back the label texts, which persist in view state, so Calcola must have run in this
    ''' request or an earlier one. Excel exports get numeric rows, and every other type gets text
    ''' rows. The output is written to the current Response.
    ''' </summary>
    Public Function Esporta(ByVal tiposalva As cEsporta.TIPO_ESPORTA, ByVal NomeUtente As String) As Boolean
        Dim CreaFile As Boolean = False
        Dim ctrEsporta As New cEsporta
        Dim Statistiche As New crStatistiche
        Dim crAll As CrystalDecisions.CrystalReports.Engine.ReportDocument = Statistiche

        If tiposalva = cEsporta.TIPO_ESPORTA.EXCEL Then CreaFile = True

        ' The report's formula fields show the captions for the six statistics.
        With crAll
            .DataDefinition.FormulaFields("Tempo1").Text = mNumCampioniStr
            .DataDefinition.FormulaFields("Valore1").Text = mMinimoStr
            .DataDefinition.FormulaFields("Tempo2").Text = mMassimoStr
            .DataDefinition.FormulaFields("Valore2").Text = mMediaStr
            .DataDefinition.FormulaFields("Tempo3").Text = mDevStdStr
            .DataDefinition.FormulaFields("Valore3").Text = mVarianzaStr
        End With
        ' The result of EsportaWeb below can still turn this to False.
        Esporta = PopolaCollection(crAll, NomeUtente, CreaFile)

        With ctrEsporta
            .TipoEsporta = tiposalva
            .MyReportDocument = crAll
            .FileName = mStatisticheStr
            If .EsportaWeb(Me.Response) = False Then
                Esporta = False
                ExMessage = .ExMessage
            End If
        End With
        mExpData.Clear()
        mExpDataInt.Clear()
    End Function
    ''' <summary>
    ''' Keeps only the text before the first space, dropping the unit (for example "12.5 bar" gives
    ''' 12.5), and returns 0 for empty or unparsable text.
    ''' </summary>
    Public Function TextToDouble(ByVal str As String) As Double
        TextToDouble = 0
        Try
            If str <> "" Then
                Return CDbl(str.Split(" ".ToCharArray)(0))
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' When iIsInt is True, label texts become numbers and the unit moves into the subtitle;
    ''' otherwise the labels are copied as shown, unit included.
    ''' </summary>
    Private Function PopolaCollection(ByVal crAll As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal NomeUtente As String, ByVal iIsInt As Boolean) As Boolean
        Dim rowDataStr As cStatRepStr
        Dim rowData As cStatRep
        Dim titolo As String
        mExpData = New List(Of cStatRepStr)
        mExpDataInt = New List(Of cStatRep)
        rowDataStr = New cStatRepStr
        rowData = New cStatRep
        PopolaCollection = True
        titolo = ""
        If iIsInt Then
            ' Converting empty text to Long would throw, so an empty count leaves the default
            ' value.
            If lCampVal.Text <> "" Then
                rowData.NumeroCampioni = CType(lCampVal.Text, Long)
            End If
            rowData.Minimo = TextToDouble(lMinVal.Text)
            rowData.Massimo = TextToDouble(lMaxVal.Text)
            rowData.Media = TextToDouble(lMediaVal.Text)
            rowData.DeviazioneStandard = TextToDouble(lDevVal.Text)
            rowData.Varianza = TextToDouble(lVarVal.Text)

            mExpDataInt.Add(rowData)
            Dim umStr As String = ""
            Dim um As String = ""
            Try
                ' The unit is the second space-separated part of the minimum label, for example
                ' "3.2 bar" gives "bar"; an empty label throws, the error is swallowed, and the
                ' unit stays empty.
                um = lMinVal.Text.Split(" ".ToCharArray)(1)
            Catch ex As Exception
            End Try

            If um <> "" Then umStr = " (" & um & ")"
            titolo = String.Format(mSottotitolo, Ingresso & umStr, Inizio.ToString(mDateFormat & " HH:mm:ss"), Fine.ToString(mDateFormat & " HH:mm:ss"))
        Else
            rowDataStr.NumeroCampioni = lCampVal.Text
            rowDataStr.Minimo = lMinVal.Text
            rowDataStr.Massimo = lMaxVal.Text
            rowDataStr.Media = lMediaVal.Text
            rowDataStr.DeviazioneStandard = lDevVal.Text
            rowDataStr.Varianza = lVarVal.Text
            mExpData.Add(rowDataStr)
            titolo = String.Format(mSottotitolo, Ingresso, Inizio.ToString(mDateFormat & " HH:mm:ss"), Fine.ToString(mDateFormat & " HH:mm:ss"))
        End If
        crAll.SummaryInfo.ReportComments = titolo
        crAll.SummaryInfo.ReportAuthor = mUserRep & NomeUtente
        crAll.SummaryInfo.ReportTitle = "Ralravik Telecontrollo - " & mStatisticheStr
        If iIsInt Then
            ' The data source type matches the row kind chosen by iIsInt.
            crAll.SetDataSource(mExpDataInt)
        Else
            crAll.SetDataSource(mExpData)
        End If
    End Function

    ''' <summary>
    ''' Runs only if the language file has a "StatCtl" section; CercaVoce receives the current text
    ''' as a fallback, so missing keys keep the existing captions.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("StatCtl") Then
            mNumCampioniStr = Lang.CercaVoce("mNumCampioniStr", mNumCampioniStr)
            mMinimoStr = Lang.CercaVoce("mMinimoStr", mMinimoStr)
            mMassimoStr = Lang.CercaVoce("mMassimoStr", mMassimoStr)
            mMediaStr = Lang.CercaVoce("mMediaStr", mMediaStr)
            mDevStdStr = Lang.CercaVoce("mDevStdStr", mDevStdStr)
            mVarianzaStr = Lang.CercaVoce("mVarianzaStr", mVarianzaStr)
            mStatisticheStr = Lang.CercaVoce("mStatisticheStr", mStatisticheStr)
            mSottotitolo = Lang.CercaVoce("mSottotitolo", mSottotitolo)
            mUserRep = Lang.CercaVoce("mUserRep", mUserRep)
            pVal.GroupingText = Lang.CercaVoce("pVal", pVal.GroupingText)
            lCamp.Text = Lang.CercaVoce("lCamp", lCamp.Text)
            lMin.Text = Lang.CercaVoce("lMin", lMin.Text)
            lMax.Text = Lang.CercaVoce("lMax", lMax.Text)
            lMedia.Text = Lang.CercaVoce("lMedia", lMedia.Text)
            lDev.Text = Lang.CercaVoce("lDev", lDev.Text)
            lVar.Text = Lang.CercaVoce("lVar", lVar.Text)
            pGraph.GroupingText = Lang.CercaVoce("pGraph", pGraph.GroupingText)
        End If
    End Sub
End Class
