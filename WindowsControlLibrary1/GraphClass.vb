Imports ClassiBase
Imports StruttureDati
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports System.Drawing


''' <summary>Classe che gestisce la grafica del controllo</summary>
''' <remarks></remarks>
Public Class cGraphClass

    ''' <summary>
    ''' Seconds shown by one horizontal pixel, picked by mFattoreScala (1 to 16) as index
    ''' mFattoreScala - 1. IntervalloTempo chooses the first entry whose panel width covers the
    ''' requested interval.
    ''' </summary>
    Public Shared mRappSecPix As Integer() = New Integer() {1, 2, 3, 4, 5, 10, 20, 40, 80, 160, 320, 640, 1280, 2560, 5620, 10240}
    Private mStato As New CtlState

    ''' <summary>
    ''' Date caption format is the culture's short date with a two-digit year, e.g. "dd/MM/yyyy"
    ''' becomes "dd/MM/yy".
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
    Private mPenGrid As New Pen(Color.Gray)
    Private mBackColor As Color = Color.Black

    Private mPanGraphWidth As Integer
    Private mPanGraphHeight As Integer
    Private mPbScalaWidth As Integer
    Private mPbScalaHeight As Integer
    Private mInizio As Integer
    Private mPassoSec As Long
    ''' <summary>
    ''' Value drawn per channel (0 to 3) and pixel column (0 to 901). DisegnaBlocco fills it, and
    ''' columns between two samples repeat the previous column's value.
    ''' </summary>
    Public mValues(3, 901) As Single
    Private mGridList As List(Of Integer)
#Region "Proprieta'"
    ''' <summary>Imposta o recupera il colore di sfondo del grafico</summary>
    ''' <value>Colore di sfondo da impostare</value>
    ''' <returns>Colore di sfondo utilizzato</returns>
    ''' <remarks></remarks>
    Public Property BackColor() As Color
        Get
            Return mBackColor
        End Get
        Set(ByVal Value As Color)
            mBackColor = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta l'intervallo tra due campioni nella pagina</summary>
    ''' <value>Intervallo da usare (sec)</value>
    ''' <returns>Intervallo utilizzato dalla classe (sec)</returns>
    Public Property PassoSec() As Long
        Get
            Return mPassoSec
        End Get
        Set(ByVal Value As Long)
            mPassoSec = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta la dimensione orizzontale del pannello grafico</summary>
    ''' <value>Fissa le dimensioni orizzontali del pannello grafico</value>
    ''' <returns>Dimensioni orizzontali pannello grafico (pixel)</returns>
    Public Property PanGraphWidth() As Integer
        Get
            Return mPanGraphWidth
        End Get
        Set(ByVal Value As Integer)
            mPanGraphWidth = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta le dimensioni verticali del pannello grafico</summary>
    ''' <value>Fissa la dimensione del pannello grafico</value>
    ''' <returns>Dimensioni verticali pannello grafico (pixel)</returns>
    Public Property PanGraphHeight() As Integer
        Get
            Return mPanGraphHeight
        End Get
        Set(ByVal Value As Integer)
            mPanGraphHeight = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta le dimensioni orizzontali dell'area che contiene la scala</summary>
    ''' <value>Fissa le dimensioni dell'area scala</value>
    ''' <returns>Dimensioni orizzontali dell'area scala</returns>
    Public Property PbScalaWidth() As Integer
        Get
            Return mPbScalaWidth
        End Get
        Set(ByVal Value As Integer)
            mPbScalaWidth = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta le dimensioni verticali dell'area che contiene la scala</summary>
    ''' <value>Fissa le dimensioni dell'area scala</value>
    ''' <returns>Dimensioni verticali dell'area scala</returns>
    Public Property PbScalaHeight() As Integer
        Get
            Return mPbScalaHeight
        End Get
        Set(ByVal Value As Integer)
            mPbScalaHeight = Value
        End Set
    End Property

    ''' <summary>Recupera o imposta la dimensione in pixel del titolo</summary>
    ''' <value>Fissa la dimensione della barra del titolo (pixel)</value>
    ''' <returns>Dimensioni della barra del titolo (pixel)</returns>
    Public Property Inizio() As Integer
        Get
            Return mInizio
        End Get
        Set(ByVal Value As Integer)
            mInizio = Value
        End Set
    End Property

    ''' <summary>Recupera e imposta i parametri che descrivono lo stato del grafico</summary>
    ''' <value>Imposta i parametri</value>
    ''' <returns>Valori dei parametri</returns>
    Public Property Stato() As CtlState
        Get
            Return mStato
        End Get
        Set(ByVal Value As CtlState)
            mStato = Value
        End Set
    End Property
#End Region
#Region "Metodi"
    ''' <summary>Trasforma un intero in una Penna</summary>
    ''' <param name="MyInt">Intero da trasformare</param>
    ''' <returns>Penna ottenuta dalla conversione</returns>
    Public Shared Function IntToPen(ByVal MyInt As Integer) As Pen
        ' Each call returns a new Pen, which the caller has to dispose.
        Return New Pen(Color.FromArgb(MyInt))
    End Function

    ''' <summary>Trasforma una penna in un intero</summary>
    ''' <param name="MyPen">Penna da trasformare</param>
    ''' <returns>Intero associato alla penna</returns>
    Public Shared Function PenToInt(ByVal MyPen As Pen) As Integer
        Return MyPen.Color.ToArgb()
    End Function

    ''' <summary>
    ''' Draws the vertical scale, either as the first channel's custom labels or as 50 ticks with 11
    ''' numeric labels. It also rebuilds mGridList, which DisegnaGriglia reads when labels are on,
    ''' so with labels this must run before DisegnaGriglia.
    ''' </summary>
    Public Sub DisegnaScala(ByVal g As Graphics)
        Dim Passo As Double, PassoS As Single
            Dim Primo, Secondo As Integer
            Primo = -1
            Secondo = -1

            ' The axis is split into 50 ticks, e.g. a height of 400 gives 8 pixels per tick.
            PassoS = mPanGraphHeight / 50
            g.DrawLine(Pens.Black, 55, mInizio, 55, mInizio + 50 * PassoS)
            If mStato.mScalaEtichette And mStato.mNumCanali > 0 And mStato.mEtichette(0).Tipi.Count > 0 Then
                ' Pixels per value unit, e.g. height 400 and scale -50 to 100 give 400 / 150 ≈
                ' 2.67.
                Dim Pass As Double = CDbl(mPanGraphHeight) / CDbl(mStato.mScaleTop - mStato.mScaleBottom)
                mGridList = New List(Of Integer)
                For Each l As cCustomLabel In mStato.mEtichette(0).Tipi.Values
                    Primo = -1
                    Secondo = -1
                    ' Only limits inside the scale range get a tick. The grid offset is stored
                    ' relative to mInizio, because the chart panel has no title bar.
                    If Not l.PrimoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO AndAlso l.PrimoLimite >= mStato.mScaleBottom And l.PrimoLimite <= mStato.mScaleTop Then
                        Primo = mInizio + (mStato.mScaleTop - l.PrimoLimite) * Pass
                        g.DrawLine(Pens.Black, 46, Primo, 56, Primo)
                        mGridList.Add(Primo - mInizio)
                    End If
                    If Not l.SecondoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO AndAlso l.SecondoLimite >= mStato.mScaleBottom And l.SecondoLimite <= mStato.mScaleTop Then
                        Secondo = mInizio + (mStato.mScaleTop - l.SecondoLimite) * Pass
                        g.DrawLine(Pens.Black, 46, Secondo, 56, Secondo)
                        mGridList.Add(Secondo - mInizio)
                    End If

                    ' With no first operator, the label is centred between the second limit and
                    ' the bottom of the axis.
                    If l.PrimoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO Then
                        If Secondo > -1 Then AddLabel(g, l.Nome, (mPanGraphHeight + mInizio + Secondo) \ 2 - 9)
                    ElseIf l.SecondoOperatore = cCustomLabel.OPERATORE_LABEL.OL_NO Then
                        ' With only a first operator of type OL_MAGGIORE_UGUALE, the label is
                        ' centred on the first limit's tick (7 is about half the 12-pixel label
                        ' box).
                        If l.PrimoOperatore = cCustomLabel.OPERATORE_LABEL.OL_MAGGIORE_UGUALE Then
                            If l.SecondoLimite >= mStato.mScaleBottom Then
                                If Secondo = -1 Then Secondo = mInizio
                                AddLabel(g, l.Nome, Primo - 7)
                            End If
                        Else
                            ' With any other single operator, the label goes midway between the
                            ' first limit and the top; an off-scale first limit counts as the axis
                            ' bottom.
                            If l.PrimoLimite <= mStato.mScaleTop Then
                                If Primo = -1 Then Primo = mInizio + mPanGraphHeight
                                AddLabel(g, l.Nome, (Primo + mInizio) \ 2 - 7)
                            End If
                        End If
                    Else
                        ' With both operators, the label goes midway between the two limits, with
                        ' off-scale limits clamped to the bottom (first) and the top (second).
                        If l.PrimoLimite <= mStato.mScaleTop And l.SecondoLimite >= mStato.mScaleBottom Then
                            If Primo = -1 Then Primo = mInizio + mPanGraphHeight
                            If Secondo = -1 Then Secondo = mInizio
                            If Primo > -1 Then AddLabel(g, l.Nome, (Primo + Secondo) \ 2 - 7)
                        End If
                    End If

                Next
            Else
                ' Numeric scale: a long tick and a label every 5th tick. With 100 to -50 the step
                ' is 3, so the labels read 100, 85, 70 ... -50.
                Passo = CSng(mStato.mScaleTop - mStato.mScaleBottom) / 50
                For i = 0 To 50
                    If i Mod 5 = 0 Then
                        g.DrawLine(Pens.Black, 46, mInizio + (i * PassoS), 56, mInizio + (i * PassoS))
                        Dim d As Double = mStato.mScaleTop - i * Passo
                        AddLabel(g, FormatNumber(d, 1), mInizio - 7 + (i * PassoS))
                    Else
                        If i < 50 Then
                            g.DrawLine(Pens.Black, 51, mInizio + (i * PassoS), 56, mInizio + (i * PassoS))
                        End If
                    End If
                Next i
            End If
    End Sub
    ''' <summary>
    ''' Pos is the top of a 45x12 box. The text is right-aligned so it ends at x=46, where the ticks
    ''' start.
    ''' </summary>
    Private Sub AddLabel(ByVal g As Graphics, ByVal Text As String, ByVal Pos As Integer)
        Using F As New Font("Microsoft Sans Serif", 8)
            Using brush As New SolidBrush(Color.Black)
                Dim r As New Rectangle(1, Pos, 45, 12)
                Dim sf As New StringFormat
                sf.Alignment = StringAlignment.Far
                sf.LineAlignment = StringAlignment.Near
                g.DrawString(Text, F, brush, r, sf)
            End Using
        End Using
    End Sub


    ''' <summary>Disegna il blocco o la parte di blocco ritenuta significativa</summary>
    ''' <param name="MyCnn">Connessione per l'accesso al database</param>
    ''' <param name="MyBlocco">Blocco da disegnare</param>
    ''' <remarks>Riporta in scala secondo i parametri dell'oggetto passato e disegna il blocco
    ''' attraverso le linee costituenti. Se il blocco non e' stato già caricato, provvede
    ''' a caricare e scaricare le misure del blocco o parte di esso.
    ''' Provvede a memorizzare valori significativi per l'uso successivo in pixel</remarks>
    Public Sub DisegnaBlocco(ByVal g As Graphics, ByRef MyCnn As SqlClient.SqlConnection, ByRef MyBlocco As cBlocco, ByVal numCh As Integer)

        ' Maps the block's samples inside mDataInizio..mDataFine to pixel columns (mPassoSec
        ' seconds each), draws channel numCh and records the per-column values in mValues. It
        ' relies on mPassoSec and mDataInizio set by DisegnaGriglia.
        Dim Caricato, Avanzato, Finale As Boolean
        Dim i, Inizio, Fine, Unpixel, Lavorato As Integer
        Dim Finito As Long
        Dim Rapp, SecFinito, SecLavorato, RapppixVal As Double
        Dim Y(901), Colonna, ColonnaFinale As Integer
        Caricato = False
        Finale = False
        Avanzato = False

        ' Same value-to-pixel factor as DisegnaAllarme, so the alarm lines match the traces.
        RapppixVal = mPanGraphHeight / (mStato.mScaleTop - mStato.mScaleBottom)
        'è possibile determinare quanti campioni è possibile disegnare.
        Rapp = mPassoSec / MyBlocco.TempoCampionamento

        ' Time of the last sample, e.g. 100 samples at 10 s from 12:00:00 end at 12:16:30.
        Dim fine_blocco As Date = MyBlocco.InizioMisure.AddSeconds((MyBlocco.NumeroMisure - 1) * MyBlocco.TempoCampionamento)
        If MyBlocco.InizioMisure >= mStato.mDataInizio Then
            ' A block that starts at or after the window end is not drawn.
            If MyBlocco.InizioMisure >= mStato.mDataFine Then Exit Sub
            Inizio = 0
            'Calcola la posizione sull'asse X di primo pixel
            Unpixel = DateAndTime.DateDiff(DateInterval.Second, mStato.mDataInizio, MyBlocco.InizioMisure) / mPassoSec

            If fine_blocco <= mStato.mDataFine Then
                'Riga iniziale
                Finito = DateAndTime.DateDiff(DateInterval.Second, MyBlocco.InizioMisure, fine_blocco)
            Else
                'Riga finale a mStop
                Finito = DateAndTime.DateDiff(DateInterval.Second, MyBlocco.InizioMisure, mStato.mDataFine)
                'Arrotonda all'intero inferiore
                Finito = Finito - Finito Mod MyBlocco.TempoCampionamento
                ' The block goes on past the window end, so the sample after the last counted one
                ' closes the trace at the right edge.
                Finale = True
            End If
        Else
            ' A block that ends at or before the window start is not drawn.
            If fine_blocco <= mStato.mDataInizio Then Exit Sub
            'memorizza blocco se iniziato prima
            Avanzato = True
            'Determina il campione dal quale incominciare a disegnare
            Inizio = CInt(DateAndTime.DateDiff(DateInterval.Second, MyBlocco.InizioMisure, mStato.mDataInizio) / MyBlocco.TempoCampionamento) + 1

            'Calcola la posizione sull'asse X di primo pixel
            Unpixel = DateAndTime.DateDiff(DateInterval.Second, mStato.mDataInizio, MyBlocco.InizioMisure.AddSeconds(Inizio * MyBlocco.TempoCampionamento)) / mPassoSec
            If fine_blocco > mStato.mDataFine Then
                'scrive una riga dal penultimo punto fino al punto di stop
                Finito = DateAndTime.DateDiff(DateInterval.Second, MyBlocco.InizioMisure.AddSeconds(Inizio * MyBlocco.TempoCampionamento), mStato.mDataFine)
                'riporta il numero di secondi ad un multiplo del tempo di campionamento
                Finito = Finito - Finito Mod MyBlocco.TempoCampionamento
                Finale = True
            Else
                'Riga iniziale
                Finito = DateAndTime.DateDiff(DateInterval.Second, MyBlocco.InizioMisure.AddSeconds(Inizio * MyBlocco.TempoCampionamento), fine_blocco)
            End If
        End If

        ' Samples in range, both ends included, e.g. 90 s at 10 s gives 10 samples.
        Fine = (Finito \ MyBlocco.TempoCampionamento) + 1

        ' Columns spanned, counting one extra sample interval, e.g. (90 + 10) \ 20 = 5.
        Lavorato = (Finito + MyBlocco.TempoCampionamento) \ mPassoSec
        If Fine = 0 Or Lavorato = 0 Then
            Exit Sub
        End If

        ' The whole block is loaded only when more than 5 samples are needed and it has fewer than
        ' 50000 samples. Otherwise CercaCampione runs one query per sample.
        If Fine > 5 And MyBlocco.NumeroMisure < 50000 Then
            Caricato = True
            CaricaMisureBlocco(MyCnn, MyBlocco)
        End If
        'Elabora i valori del blocco per disegnarli
        Dim Val As Single

        ' At least as many samples as columns: one sample per column, stepping Fine / Lavorato
        ' samples, e.g. 10 samples over 5 columns take every second one.
        If Fine >= Lavorato Then
            'Disegna tutte le misure
            Rapp = Fine / Lavorato
            SecFinito = Inizio
            For I = Unpixel To Unpixel + Lavorato - 1

                If Caricato Then
                    Val = MyBlocco.Valore(Inizio)
                Else
                    Val = CercaCampione(MyCnn, MyBlocco, Inizio)
                End If
                Y(I) = mPanGraphHeight - (Val - mStato.mScaleBottom) * RapppixVal
                mValues(numCh, I) = Val

                If I > Unpixel Then
                    g.DrawLine(IntToPen(mStato.mCanali(numCh).MyPen), I - 1, Y(I - 1), I, Y(I))
                Else
                    ' A single column gives no line to draw, so a 1x1 point is drawn instead.
                    If Lavorato = 1 Then
                        g.FillRectangle(IntToPen(mStato.mCanali(numCh).MyPen).Brush, I, Y(I), 1, 1)
                    End If
                End If

                ' The step is kept fractional in SecFinito, and Inizio gets it rounded to the
                ' nearest sample.
                SecFinito += Rapp
                Inizio = SecFinito

            Next I
        Else
            'Disegna metà misure
            Rapp = Lavorato / Fine
            ' Fewer samples than columns: each sample moves Rapp columns, e.g. 5 samples over 10
            ' columns move 2 pixels each.
            SecLavorato = Unpixel

            ' The block started before the window, so the earlier sample is read into Y(0) and the
            ' first segment comes in from that point.
            If Avanzato = True And Inizio > 0 Then
                'riporta indietro inizio di un passo
                If Caricato Then
                    Val = MyBlocco.Valore(Inizio - 1)
                Else
                    Val = CercaCampione(MyCnn, MyBlocco, Inizio - 1)
                End If
                'Calcola la y 
                Y(0) = mPanGraphHeight - (Val - mStato.mScaleBottom) * RapppixVal
                mValues(numCh, 0) = Val
            End If
            For I = Inizio To Inizio + Fine - 1
                If Caricato Then
                    Val = MyBlocco.Valore(I)
                Else
                    Val = CercaCampione(MyCnn, MyBlocco, I)
                End If

                Y(Unpixel) = mPanGraphHeight - (Val - mStato.mScaleBottom) * RapppixVal

                mValues(numCh, Unpixel) = Val

                If I = Inizio Then
                    If Avanzato = True And Inizio > 0 Then
                        'Riporta indietro di un elemento
                        If Unpixel > 1 Then
                            ' Columns before the first sample take column 0's value.
                            For Colonna = 1 To Unpixel - 1
                                mValues(numCh, Colonna) = mValues(numCh, Colonna - 1)
                            Next
                        End If
                        g.DrawLine(IntToPen(mStato.mCanali(numCh).MyPen), CSng(SecLavorato - Rapp), Y(0), Unpixel, Y(Unpixel))
                    Else
                        ' The block starts inside the window, so its first sample is drawn as a
                        ' point.
                        g.FillRectangle(IntToPen(mStato.mCanali(numCh).MyPen).Brush, Unpixel, Y(Unpixel), 1, 1)
                    End If
                ElseIf I > Inizio Then

                    ' Columns skipped between two samples repeat the previous value, so every
                    ' column in mValues has one.
                    If Math.Round(SecLavorato - Rapp) + 1 < Unpixel Then
                        For Colonna = CInt(SecLavorato - Rapp) + 1 To Unpixel - 1
                            mValues(numCh, Colonna) = mValues(numCh, Colonna - 1)
                        Next
                    End If

                    g.DrawLine(IntToPen(mStato.mCanali(numCh).MyPen), CSng(SecLavorato - Rapp), Y(SecLavorato - Rapp), Unpixel, Y(Unpixel))
                End If


                SecLavorato = SecLavorato + Rapp
                ' Column of the next sample, rounded from the fractional position.
                Unpixel = SecLavorato

                If I = Inizio + Fine - 1 Then

                    ' The window ends inside the block: sample I + 1 is placed at the next column,
                    ' capped at 900.
                    If Finale = True Then
                        ' Any error on this closing segment is dropped, and the trace drawn so far
                        ' stays.
                        Try
                            'Trova stessa misura all'ultimo secondo e fa il confronto
                            If Caricato Then
                                Val = MyBlocco.Valore(I + 1)
                            Else
                                Val = CercaCampione(MyCnn, MyBlocco, I + 1)
                            End If
                            ColonnaFinale = Unpixel
                            If ColonnaFinale > 900 Then ColonnaFinale = 900
                            Y(ColonnaFinale) = mPanGraphHeight - (Val - mStato.mScaleBottom) * RapppixVal
                            mValues(numCh, ColonnaFinale) = Val
                            'Disegna fino al valore giusto in mdatastop
                            If (Math.Round(SecLavorato - Rapp) + 1) < ColonnaFinale Then
                                For Colonna = Math.Round(SecLavorato - Rapp) + 1 To ColonnaFinale - 1
                                    mValues(numCh, Colonna) = mValues(numCh, Colonna - 1)
                                Next
                            End If
                            g.DrawLine(IntToPen(mStato.mCanali(numCh).MyPen), CSng(SecLavorato - Rapp), Y(SecLavorato - Rapp), Unpixel, Y(ColonnaFinale))
                            mValues(numCh, ColonnaFinale) = mValues(numCh, ColonnaFinale - 1)
                        Catch ex As Exception
                        End Try
                    End If

                End If
            Next I

        End If
        ' Only a block loaded by this call has its values released here.
        If Caricato = True Then MyBlocco.LiberaMemoria()

    End Sub

    ''' <summary>Cerca nel vettore delle misure del blocco quella all'indice passato</summary>
    ''' <param name="MyCnn">Connessione per l'accesso al database</param>
    ''' <param name="MyBlocco">Blocco da cui farsi restituire il valore nCamp</param>
    ''' <param name="nCamp">Numero individuale della misura da restituire</param>
    ''' <returns>Valore del 's campione in nCamp</returns>
    ''' <remarks>Carica ed esamina il vettore delle misure del blocco in macchina</remarks>
    Public Function CercaCampione(ByRef MyCnn As SqlClient.SqlConnection, ByRef MyBlocco As cBlocco, ByVal nCamp As Integer) As Single

        ' One query per sample. IndiceBlocco starts at 1, so it is nCamp + 1. With no matching row
        ' the result is 0, and with several the last one wins.
        Dim MyDataAdapterMemoryStruct As New SqlDataAdapter
        Dim MyDatasetMemoryStruct As New DataSet()
        Dim mySelectQueryMemoryStruct As String
        Dim MyDataRowMemoryStruct As DataRow
        'Determina quale misura corrisponde all'indice del mese
        'Esegue una select sulla tabella blocchi
        mySelectQueryMemoryStruct = "Select * from dbo.Misure where NumBlocco = @NumBlocco and IndiceBlocco = @IndiceBlocco order by IndiceBlocco"
        MyDataAdapterMemoryStruct.SelectCommand = New SqlCommand(mySelectQueryMemoryStruct, MyCnn)
        MyDataAdapterMemoryStruct.SelectCommand.Parameters.AddWithValue("@NumBlocco", CStr(MyBlocco.NumeroBlocco))
        MyDataAdapterMemoryStruct.SelectCommand.Parameters.AddWithValue("@IndiceBlocco", CStr(nCamp + 1))
        MyDataAdapterMemoryStruct.Fill(MyDatasetMemoryStruct, "Misure")
        For Each MyDataRowMemoryStruct In MyDatasetMemoryStruct.Tables("Misure").Rows
            CercaCampione = MyDataRowMemoryStruct("Valore")
        Next

    End Function

    ''' <summary>Carica il vettore delle misure all'apertura del blocco in macchina</summary>
    ''' <param name="MyCnn">Connessione per l'accesso al database</param>
    ''' <param name="MyBlocco">Blocco su cui fare il caricamento misure</param>
    ''' <returns>Una variabile booleana indicante se il caricamento è avvenuto o meno</returns>
    ''' <remarks>Carica il vettore delle misure all'apertura del blocco in macchina.
    ''' Serve per velocizzare il disegno visto il ridotto numero delle elaborazioni da
    ''' effettuare caricando il blocco in alcuni casi</remarks>
    Public Function CaricaMisureBlocco(ByRef MyCnn As SqlClient.SqlConnection, ByRef MyBlocco As cBlocco) As Boolean
        'Routine di caricamento misure
        Dim MyDataAdapterMemoryStruct As New SqlDataAdapter
        Dim MyDatasetMemoryStruct As New DataSet()
        Dim mySelectQueryMemoryStruct As String
        Dim MyDataRowMemoryStruct As DataRow
        Dim i As Integer
        'Routine identica a quella del cercaCampione a meno del vettore delle misure
        'Inserimento delle misure

        'Esegue una select sulla tabella blocchi
        mySelectQueryMemoryStruct = "Select * from dbo.Misure where NumBlocco = @NumBlocco order by IndiceBlocco"
        MyDataAdapterMemoryStruct.SelectCommand = New SqlCommand(mySelectQueryMemoryStruct, MyCnn)
        MyDataAdapterMemoryStruct.SelectCommand.Parameters.AddWithValue("@NumBlocco", CStr(MyBlocco.NumeroBlocco))
        MyDataAdapterMemoryStruct.Fill(MyDatasetMemoryStruct, "Misure")
        MyBlocco.NumeroMisure = MyBlocco.NumeroMisureSenzaRedim
        'Scorre tutte le righe. Ogni record corrisponde ad una misura.
        i = 0
        For Each MyDataRowMemoryStruct In MyDatasetMemoryStruct.Tables("Misure").Rows
            'Carica il vettore delle misure
            MyBlocco.Valore(i) = MyDataRowMemoryStruct("Valore")
            i += 1
        Next

    End Function
    ''' <summary>Disegna la linea che definisce un allarme impostato sul blocco</summary>
    ''' <param name="Num">Indice dell'allarme da disegnare</param>
    ''' <remarks></remarks>
    Public Sub DisegnaAllarme(ByVal g As Graphics, ByVal Num As Integer)
        Dim Y As Integer
        ' Same factor as DisegnaBlocco, e.g. height 400, scale -50 to 100 and alarm 25 give y =
        ' 400 - 75 × 2.67 = 200. Values off the scale fall outside the panel.
        Dim RapppixVal As Double = mPanGraphHeight / (mStato.mScaleTop - mStato.mScaleBottom)

        Y = mPanGraphHeight - (mStato.mAllarmi(Num).Valore - mStato.mScaleBottom) * RapppixVal

        g.DrawLine(IntToPen(mStato.mAllarmi(Num).MyPen), 0, Y, mPanGraphWidth, Y)
    End Sub

    ''' <summary>Disegna la griglia tra date</summary>
    ''' <remarks>Disegna la griglia delineando il rapporto time giorni ore minuti corrispondente
    ''' al passo utilizzato</remarks>
    Public Sub DisegnaGriglia(ByVal g As Graphics)
        Dim flag As Boolean = False
        'Disegna quadrettatura sullo sfondo
        Dim x, y, i, j, l, k As Integer
        Dim Dy, Dx As Double
        Dim Brp As Brush
        Dim a As DateTime

        ' Sets the seconds per pixel and, further down, mDataInizio for DisegnaBlocco, so the grid
        ' must be drawn before the blocks. mFattoreScala must be 1 to 16.
        mPassoSec = mRappSecPix(mStato.mFattoreScala - 1)
        mBackColor = Color.FromArgb(mStato.mBackColor)
        g.Clear(mBackColor)
        ' Both sides come from FromArgb, so they match on the ARGB value. Color equality also
        ' compares the known-color name, so Color.Black itself would not match.
        Select Case mBackColor
            Case Color.FromArgb(System.Drawing.Color.Black.ToArgb())
                mPenGrid.Color = Color.Gray
                Brp = Brushes.White
            Case Else
                mPenGrid.Color = Color.Black
                Brp = Brushes.Black
        End Select
        y = mPanGraphHeight
        x = mPanGraphWidth
        ' 10 horizontal bands, with 9 lines between them.
        Dy = y / 10
        mPenGrid.Width = 0.7
        mPenGrid.DashStyle = Drawing2D.DashStyle.Dash
        mPenGrid.DashPattern = New Single() {3.0F, 3.0F}
        j = Dy
        ' With custom labels, the grid lines follow the label limits in mGridList, leaving out
        ' those on the panel edges.
        If mStato.mScalaEtichette And mStato.mNumCanali > 0 And mStato.mEtichette(0).Tipi.Count > 0 Then
            For Each s As Integer In mGridList
                If s > 0 And s < mPanGraphHeight Then
                    g.DrawLine(mPenGrid, 1, s, x, s)
                End If
            Next
        Else
            For i = 1 To 9
                g.DrawLine(mPenGrid, 1, j, x, j)
                j = (i + 1) * Dy
            Next i
        End If

        ' 9 vertical bands, 8 lines, and 9 captions, the last one at the right edge.
        Dx = x / 9
        k = Dx
        ' The window start is one panel width of pixels back from mDataFine, e.g. 900 pixels at 4
        ' s/pixel is 3600 s, one hour.
        mStato.mDataInizio = mStato.mDataFine.AddSeconds(mPassoSec * (0 - mPanGraphWidth))
        flag = True
        For l = 1 To 9
            If l < 9 Then
                g.DrawLine(mPenGrid, k, 1, k, y)
            End If

            ' Panels narrower than 600 pixels caption only every other line, so the captions don't
            ' overlap.
            If mPanGraphWidth < 600 Then
                If (l Mod 2 = 0) Then
                    flag = False
                Else
                    flag = True
                End If
            End If
            If flag Then
                ' Time at the line: (l - 9) × Dx columns from the right edge, times the seconds
                ' per pixel.
                a = mStato.mDataFine.AddSeconds(Math.Round(Dx * (l - 9)) * mPassoSec)
                ' The date sits above the time, starting 53 pixels left of the line, just above
                ' the bottom grid line.
                Using labelFont As New Font("Arial", 10)
                    g.DrawString(a.ToString(mDateFormat), labelFont, Brp, k - 53, Math.Round(Dy * 9) - 15)
                    g.DrawString(a.ToString("HH:mm:ss"), labelFont, Brp, k - 53, Math.Round(Dy * 9) + 1)
                End Using
            End If
            k = (l + 1) * Dx

        Next l
    End Sub

    ''' <summary>Determina il fattore di scala in base all'intervallo di tempo da visualizzare</summary>
    ''' <remarks>Se non e' attivo lo zoom sceglie il primo rapporto secondi/pixel che contiene l'intervallo</remarks>
    Public Sub IntervalloTempo()
        ' Without zoom, takes the smallest factor whose width covers the requested interval, or 16
        ' if none does. E.g. 3600 s on 900 pixels gives 3600 <= 4 × 900, so factor 4. With zoom
        ' the factor is kept.
        Dim count As Integer

        ' Only the end is taken from the request. DisegnaGriglia derives the start from width and
        ' factor, so the window shown can be longer than the one asked for.
        mStato.mDataFine = mStato.mDataFineUt
        If Not mStato.mZoom Then
            mStato.mFattoreScala = 16

            For count = 0 To 15
                If DateAndTime.DateDiff(DateInterval.Second, mStato.mDataInizioUt, mStato.mDataFineUt) <= mRappSecPix(count) * mPanGraphWidth Then
                    mStato.mFattoreScala = count + 1
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region
End Class

''' <summary>
''' Serializable chart settings: scale range, time window, channels, alarms and labels, up to 4 each
''' (index 0 to 3). Colours and pens are kept as ARGB integers (see IntToPen and PenToInt).
''' </summary>
<Serializable()> Public Class CtlState
    Public ConnStr As String
    Public mScaleTop As Integer = 100
    Public mScaleBottom As Integer = -50
    Public mFattoreScala As Integer = 3
    ''' <summary>
    ''' Formatting Now and parsing it back with CDate drops the fractions of a second.
    ''' </summary>
    Public mDataFine As Date = CDate(Now.ToString(My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy") & " HH:mm:ss"))
    Public mDataInizio As Date
    ''' <summary>
    ''' The default requested window is the last hour.
    ''' </summary>
    Public mDataInizioUt As Date = CDate(Now.AddHours(-1).ToString(My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy") & " HH:mm:ss"))
    Public mDataFineUt As Date = CDate(Now.ToString(My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy") & " HH:mm:ss"))
    Public mTipoCerca As TIPO_CERCA = TIPO_CERCA.TC_IDCAN
    Public mZoom As Boolean = False
    Public mCanali(3) As Canale
    Public mAllarmi(3) As Allarme
    Public mEtichette(3) As IListaLabel
    Public mNumCanali As Integer
    Public mNumAllarmi As Integer
    Public mBackColor As Integer = Color.Black.ToArgb
    Public mScalaEtichette As Boolean = False
    Public mValoriEtichette As Boolean = False
    Public mReportEtichette As Boolean = False

    Public Sub New()
        For i As Integer = 0 To 3
            mEtichette(i) = New cListaLabel
            mCanali(i) = New Canale
        Next

        For i As Integer = 0 To 3
            mAllarmi(i) = New Allarme
        Next

    End Sub

    <Serializable()> Public Structure Canale

        ''' <summary>
        ''' ARGB colour of the trace, turned into a Pen by IntToPen.
        ''' </summary>
        Public MyPen As Integer
        Public Nome As String
        Public Unita As String
        Public Descrizione As String
        Public Indirizzo As String
        Public NumCanale As Integer


    End Structure

    Public Enum TIPO_CERCA
        TC_INDCAN
        TC_IDCAN
    End Enum

    <Serializable()> Public Structure Allarme

        Public MyPen As Integer
        Public Nome As String
        Public Descrizione As String
        Public Valore As Single

    End Structure
    Public Enum TIPO_ESPORTA
        TE_TUTTO = 0
        TE_VIS = 1
    End Enum
End Class
