Imports System.IO
Imports System.Windows.Forms
Imports GestioneUtenti
Imports Istogramma
Imports ConfigurazioneCanali
Imports ModuloStatistiche
Imports StoricoDati
Imports WindowsControlLibrary1
Imports Xunit

''' <summary>
''' xUnit builds one Db for the whole class and hands it to the constructor, so all these tests read
''' the same data.
''' </summary>
Public Class StoricoTests
    Implements IClassFixture(Of Db)

    Private ReadOnly mDb As Db

    Public Sub New(ByVal db As Db)
        mDb = db
    End Sub

    ''' <summary>
    ''' The form is shown so that its controls exist before the buttons are clicked. The caller owns
    ''' the form and disposes it with Using.
    ''' </summary>
    Private Function Statistiche() As fStatistiche
        Dim f As New fStatistiche With {.ConnectionString = mDb.ConnConf, .ConnectionStringData = mDb.ConnDati, .Utente = New cUtente With {.ID = 1, .Nome = "Mario"}}
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub Statistiche_SuValoriNoti()
        Dim msg As New List(Of String)
        Using f As fStatistiche = Statistiche()
            ' No file name is needed here. An empty msg means no message box appeared during the
            ' calculation.
            ConDialoghi(Sub() Pulsante(f, "tsbCalcola").PerformClick(), "", msg)
            Assert.Empty(msg)
            Assert.Equal("5", Ctl(Of Label)(f, "lCampVal").Text)
            ' FormatNumber follows the current culture, so the expected text matches whatever
            ' decimal separator the form uses.
            Assert.Equal(FormatNumber(30, 2) & " C", Ctl(Of Label)(f, "lMediaVal").Text)
            ' The deviation is the square root of the variance asserted next: about 15.81 for 250.
            Assert.Equal(FormatNumber(Math.Sqrt(250), 2) & " C", Ctl(Of Label)(f, "lDevVal").Text)
            Assert.Equal(FormatNumber(250, 2), Ctl(Of Label)(f, "lVarVal").Text)
            ' default bins: 10 of width 10 from -50; 50 falls in the last, closed one
            Dim bars = Ctl(Of IstCtl)(f, "MyIstCtl").BarList.Select(Function(b) CDbl(b.BarValue)).ToArray()
            ' The bars sum to 100 over 5 samples, so each sample adds 20: one falls in each of the
            ' bins starting at 10, 20 and 30, and two fall in the last bin.
            Assert.Equal({0, 0, 0, 0, 0, 0, 20, 20, 20, 40}, bars)
        End Using
    End Sub

    <Fact>
    Public Sub Statistiche_EsportaRtfScriveIlFile()
        ' A fresh GUID name keeps parallel or repeated runs from reading each other's file.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".rtf")
        Dim msg As New List(Of String)
        Using f As fStatistiche = Statistiche()
            ConDialoghi(Sub()
                            Pulsante(f, "tsbCalcola").PerformClick()
                            CType(Pulsante(f, "cbExp"), ToolStripComboBox).SelectedIndex = 3   ' "RTF"
                            ' The export opens a save dialog, and ConDialoghi types file into it
                            ' and confirms.
                            Pulsante(f, "tsbEsporta").PerformClick()
                        End Sub, file, msg)
        End Using
        ' The checks run after the form is disposed, so whatever the export wrote is already on
        ' disk.
        Assert.Empty(msg)
        Dim testo As String = IO.File.ReadAllText(file)
        Assert.StartsWith("{\rtf", testo)
        Assert.Contains("UTENTE: Mario", testo)
        Assert.Contains(FormatNumber(30, 2) & " C", testo)
    End Sub

    ''' <summary>
    ''' Hosts a CtlGrafico, loads channel T1 over the interval, then moves the cursor across every
    ''' pixel column of panGraph. It returns the distinct non-empty values shown in lCh1, in order
    ''' of first appearance from left to right.
    ''' </summary>
    Private Function Letture(ByVal inizio As Date, ByVal fine As Date) As List(Of String)
        Using host As New Form With {.Width = 1200, .Height = 700}
            Dim g As New CtlGrafico
            host.Controls.Add(g)
            host.Show()
            g.ConnectionString = mDb.ConnDati
            g.TipoCerca = CtlState.TIPO_CERCA.TC_IDCAN
            g.Canali(0) = New CtlState.Canale With {.Nome = "T1", .MyPen = Drawing.Color.Red.ToArgb}
            g.NumCanali = 1
            ' The vertical scale runs from 0 at the bottom to 100 at the top.
            g.ScaleTop = 100
            g.ScaleBottom = 0
            g.VisualizzaIntervallo(inizio, fine)
            Dim pan As Control = Ctl(Of Control)(g, "panGraph")
            ' DisegnaIndicatoreRT is non-public and is reached by name, so renaming it breaks this
            ' helper.
            Dim cursore = GetType(CtlGrafico).GetMethod("DisegnaIndicatoreRT", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim letti As New List(Of String)
            For x As Integer = 0 To pan.Width - 1
                ' y stays fixed at 10; only x sweeps the graph.
                cursore.Invoke(g, {x, 10})
                Dim s As String = Ctl(Of Label)(g, "lCh1").Text
                ' A value already collected is dropped even if it shows up again further right.
                If s <> "" AndAlso Not letti.Contains(s) Then letti.Add(s)
            Next
            Return letti
        End Using
    End Function

    <Fact>
    Public Sub Grafico_DatiDelCanaleNellIntervallo()
        ' A window from 5 minutes before to 10 minutes after Inizio must show every stored value
        ' in order. A window ending an hour before Inizio must show none.
        Assert.Equal(Db.Valori.Select(Function(v) v.ToString()), Letture(mDb.Inizio.AddMinutes(-5), mDb.Inizio.AddMinutes(10)))
        Assert.Empty(Letture(mDb.Inizio.AddHours(-3), mDb.Inizio.AddHours(-1)))
    End Sub

    <Fact>
    Public Sub Storico_EsportaTuttoScriveIValoriDelCanale()
        Dim pag As New cPaginaTrend With {.Descrizione = "Celle"}
        pag.IDIngresso(0) = "T1"
        ' Every channel slot after the first, and every alarm slot, is set to "Nessuno", so the
        ' page shows only T1.
        For i As Integer = 1 To 2 : pag.IDIngresso(i) = "Nessuno" : Next
        For i As Integer = 0 To 3 : pag.AllarmeIng(i) = "Nessuno" : Next
        Dim pagine As New cConfTrend
        pagine.Inserisci(pag)
        Dim ing As New cListaIngressi With {.ConnectionString = mDb.ConnConf}
        ' The message from ExMessage becomes the failure text if loading fails.
        Assert.True(ing.CaricaDati(), ing.ExMessage)
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Dim msg As New List(Of String)
        Using f As New fStoricoAna(mDb.ConnDati, pagine, ing, New cUtente With {.ID = 1, .Nome = "Mario"}, mDb.ConnConf, "127.0.0.1")
            ConDialoghi(Sub()
                            ' The form is shown inside ConDialoghi, so any message box raised
                            ' while it loads is closed and counted too.
                            f.Show()
                            Pulsante(f, "bEsportaTutto").PerformClick()
                        End Sub, file, msg)
        End Using
        Assert.Empty(msg)
        Dim testo As String = IO.File.ReadAllText(file)
        For Each v As Single In Db.Valori
            ' Each value must stand between tabs, as a cell of the tab-separated export written
            ' with the current culture.
            Assert.Contains(vbTab & v.ToString() & vbTab, testo)
        Next
    End Sub
End Class
