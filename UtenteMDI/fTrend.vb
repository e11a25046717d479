' Shows a trend window that plots up to three input channels and up to four alarm thresholds in
' real time on MyGraph. On Load it builds a licence-configured copy of the channel configuration
' to read alarm set points from. It then registers the page's channels that exist in ListaIngressi
' and that the user may see. Finally it starts real-time mode at the page refresh interval or the
' shortest sampling time. Aggiorna copies current analog values into the graph slots in the order
' channels were registered, and closing stops real-time mode and tells the main form. Pagina must
' be set before Load, since Load and FormClosed dereference it.
Imports ConfigurazioneCanali
Imports WindowsControlLibrary1.CtlState
Imports System.Threading
Imports ModuloPassword
Imports GestioneUtenti
Imports WindowsControlLibrary1

Partial Public Class fTrend
    Implements ClassiBase.ILanguage


    'Definizione does per l'aggiornamento del controllo grafico
    Private Canale(3) As Canale
    Private Allarme(3) As Allarme

    'Definizione punta al Thread Principale
    Delegate Sub AggiornaDelegate()
    Private mThread As Thread

    Private mPagina As cPaginaTrend
    Private mUtente As New cUtente
    Private mAbilitaGruppi As Boolean
    ''' <summary>
    ''' Title prefix; UpdateLanguage can replace it with a translated text.
    ''' </summary>
    Private mPaginaStr As String = "Pagina "

    Public Property Pagina() As cPaginaTrend
        Get
            Return mPagina
        End Get
        Set(ByVal Value As cPaginaTrend)
            mPagina = Value
        End Set
    End Property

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
    ''' Stops the graph's real-time mode before the main form is told the page is closed.
    ''' </summary>
    Private Sub fTrend_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MyGraph.FermaRealTimeMode()
        MainForm.ChiudiTrend(mPagina.Descrizione)
    End Sub

    Private Sub fTrend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim mIng As Boolean
        ' Starts high so the first channel's sampling time replaces it; if no channel is added it
        ' stays 100000 and is used as the interval when the page has no refresh value.
        Dim IntervalloMinimo As Integer = 100000
        Dim Intervallo As Integer
        Dim mMainIng As cMainIngresso
        Dim Limiti As Integer

        'Creo una Copia della Configurazione
        Dim mListaIng As New cConfCanali
        ' Licence limits are applied to the copy before its data is loaded from ConnStrConf.
        Licence.Value.Configure(mListaIng)
        mListaIng.ConnectionString = ConnStrConf
        If Not mListaIng.CaricaDati() Then MsgBox(gErrIngr & mListaIng.ExMessage, MsgBoxStyle.Exclamation, gMsgBoxCap)

        MyGraph.Location = New System.Drawing.Point(0, 0)
        Me.Controls.Add(MyGraph)

        MyGraph.ConnectionString = ConnStr

        MyGraph.TipoCerca = TIPO_CERCA.TC_IDCAN
        MyGraph.ScalaEtichette = True
        MyGraph.ValoriEtichette = True
        MyGraph.NumCanali = 0

        ' Channels are packed into the graph: each goes to index NumCanali-1, so if page slot 0 is
        ' skipped, slot 1 lands at graph index 0.
        For Nr As Integer = 0 To 2
            Canale(Nr) = New Canale
            If mPagina.IDIngresso(Nr) <> gNessuno AndAlso
             ListaIngressi.Tipi.Contains(mPagina.IDIngresso(Nr)) Then
                mMainIng = DirectCast(ListaIngressi.Tipi.Item(mPagina.IDIngresso(Nr)), cMainIngresso)
                mIng = False
                ' With groups enabled, a channel is added only when mUtente.AppartieneForza
                ' accepts the input's groups.
                If mAbilitaGruppi Then
                    If mUtente.AppartieneForza(mMainIng.Gruppi) Then mIng = True
                Else
                    mIng = True
                End If

                If mIng Then
                    With Canale(Nr)
                        .Nome = mPagina.IDIngresso(Nr)
                        .MyPen = cGraphClass.PenToInt(mPagina.IntToPen(Pagina.Colore(Nr)))
                        .Unita = mMainIng.UM
                        .Descrizione = mMainIng.Descrizione
                    End With

                    Intervallo = mMainIng.TempoCampionamento
                    ' Keeps the smallest sampling time among added channels, e.g. 1000 and 500
                    ' give 500.
                    If Intervallo < IntervalloMinimo Then IntervalloMinimo = Intervallo
                    MyGraph.NumCanali += 1
                    MyGraph.Etichette(MyGraph.NumCanali - 1) = mMainIng.ListaEtichette
                    MyGraph.Canali(MyGraph.NumCanali - 1) = Canale(Nr)
                End If
            End If
        Next Nr

        Limiti = 0

        For Nr As Integer = 0 To 3
            Allarme(Nr) = New Allarme
            ' An alarm is considered only when an input is set, its 1-based index is positive and
            ' the page shows it in real time; And evaluates all three conditions.
            If Not mPagina.AllarmeIng(Nr) = gNessuno And mPagina.AllarmeIndex(Nr) > 0 And mPagina.VisRealTime(Nr) Then
                Dim mAlIng As Boolean = False
                If ListaIngressi.Tipi.Contains(mPagina.AllarmeIng(Nr)) Then
                    Dim mCi As cMainIngresso = DirectCast(ListaIngressi.Tipi.Item(mPagina.AllarmeIng(Nr)), cMainIngresso)
                    If mAbilitaGruppi Then
                        If mUtente.AppartieneForza(mCi.Gruppi) Then mAlIng = True Else mAlIng = False
                    Else
                        mAlIng = True
                    End If
                    If mAlIng Then
                        ' Groups are checked against ListaIngressi, but the set point is read from
                        ' the local licence-configured copy mListaIng.
                        If mListaIng.Tipi.Contains(mPagina.AllarmeIng(Nr)) Then
                            ' AllarmeIndex is 1-based, so index 1 reads Allarme(0) and
                            ' SetPoint(0); communication-error and NONE types add no threshold.
                            With DirectCast(mListaIng.Tipi.Item(mPagina.AllarmeIng(Nr)), cIngresso)
                                'Verifico che il tipo di allarme out
                                If Not .Allarme(mPagina.AllarmeIndex(Nr) - 1) = cIngresso.TIPO_ALLARME.Errore_Com And
                                   Not .Allarme(mPagina.AllarmeIndex(Nr) - 1) = cIngresso.TIPO_ALLARME.NONE Then
                                    Allarme(Nr).Valore = .SetPoint(mPagina.AllarmeIndex(Nr) - 1)
                                    ' Label joins the alarm type text, set point and input ID with
                                    ' spaces, e.g. type, 50 and T1.
                                    Dim NomeAllarme As String = StringaTipoAllarme(.Allarme(mPagina.AllarmeIndex(Nr) - 1)) & " " & Allarme(Nr).Valore & " " & mPagina.AllarmeIng(Nr)
                                    Allarme(Nr).Nome = NomeAllarme
                                    Allarme(Nr).MyPen = mPagina.AllarmeColore(Nr)
                                    Allarme(Nr).Descrizione = NomeAllarme
                                    ' Alarms are packed into graph slots 0 to Limiti-1 in the same
                                    ' way as channels.
                                    Limiti += 1
                                    MyGraph.Allarmi(Limiti - 1) = Allarme(Nr)
                                End If
                            End With
                        End If
                    End If
                End If
            End If
        Next Nr

        MyGraph.NumAllarmi = Limiti

        MyGraph.ScaleTop = mPagina.LimiteAlto
        MyGraph.ScaleBottom = mPagina.LimiteBasso

        Me.Text = mPaginaStr & mPagina.Descrizione

        ' A positive page refresh overrides the sampling time; e.g. with refresh 0 and channels at
        ' 1000 and 500, the interval is 500.
        If mPagina.Aggiornamento > 0 Then
            Intervallo = mPagina.Aggiornamento
        Else
            Intervallo = IntervalloMinimo
        End If

        'Faccio partire il Timer
        MyGraph.AvviaRealTimeMode(Intervallo, IntervalloMinimo, True, mPagina.Zoom)

    End Sub

    ''' <summary>
    ''' Reads each registered channel back by its Nome from ListaIngressi.Tipi and writes its
    ''' AnalogValue into RealTimeData at the same index.
    ''' </summary>
    Private Sub Aggiorna()
        Dim Nr As Integer
        Dim mMainIng As cMainIngresso

        For Nr = 0 To MyGraph.NumCanali - 1
            mMainIng = DirectCast(ListaIngressi.Tipi.Item(MyGraph.Canali(Nr).Nome), cMainIngresso)
            MyGraph.RealTimeData(Nr) = mMainIng.AnalogValue
        Next Nr

    End Sub

    Public Sub UpdateLanguage(Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage

        ' The prefix changes only when the fTrend section exists, with the current text passed as
        ' the fallback; the graph is updated in either case.
        If Lang.SetSection("fTrend") Then
            mPaginaStr = Lang.CercaVoce("PaginaStr", mPaginaStr)
        End If

        MyGraph.UpdateLanguage(Lang)

    End Sub
End Class
