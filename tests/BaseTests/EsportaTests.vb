Imports System.IO
Imports ClassiBase
Imports ClassiGen
Imports Xunit

Public Class EsportaTests
    Private Function Report() As crLog
        ' as fLog.PopolaCollection fills it
        Dim rows As New Collection
        Dim r As New cLogStampa
        r.Tempo = "15/12/26 10:00:00" : r.Evento = "Web login: Mario"
        rows.Add(r, "K0")
        Dim cr As New crLog
        ' Quoted strings are constant formulas, giving the column headers Data/Ora and Evento that
        ' each export must contain.
        cr.DataDefinition.FormulaFields("Tempo").Text = "'Data/Ora'"
        cr.DataDefinition.FormulaFields("Evento").Text = "'Evento'"
        cr.SummaryInfo.ReportTitle = "Log Eventi"
        cr.SetDataSource(rows)
        Return cr
    End Function

    <Theory>
    <InlineData(cEsporta.TIPO_ESPORTA.EXCEL)>
    <InlineData(cEsporta.TIPO_ESPORTA.WORD)>
    <InlineData(cEsporta.TIPO_ESPORTA.RTF)>
    Public Sub LogExportWritesRowsAndHeadersToTheFile(ByVal tipo As cEsporta.TIPO_ESPORTA)
        ' A new folder for each case, so ExportDirectory can be matched against it.
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim ex As New cEsporta
        ex.TipoEsporta = tipo
        ex.MyReportDocument = Report()
        Assert.True(ex.EsportaFile(Path.Combine(dir, "Log.out")), ex.ExMessage)
        ' ExportDirectory becomes the folder of the written file.
        Assert.Equal(dir, ex.ExportDirectory)
        Dim text As String = File.ReadAllText(Path.Combine(dir, "Log.out"))
        ' Every format must carry the title, a header, and the row's text and time as plain text.
        For Each s As String In {"Log Eventi", "Data/Ora", "Web login: Mario", "15/12/26 10:00:00"}
            Assert.Contains(s, text)
        Next
    End Sub

    <Fact>
    Public Sub PdfExportIsAPdfDocument()
        Dim f As String = Path.GetTempFileName()
        Dim ex As New cEsporta
        ex.TipoEsporta = cEsporta.TIPO_ESPORTA.PDF
        ex.MyReportDocument = Report()
        Assert.True(ex.EsportaFile(f), ex.ExMessage)
        Dim text As String = File.ReadAllText(f)
        Assert.StartsWith("%PDF-", text)
        ' Tj is the PDF text-showing operator, so the row's text must sit uncompressed in the page
        ' content.
        Assert.Contains("Web login: Mario) Tj", text)
    End Sub

    <Fact>
    Public Sub UnwritableFileFailsWithAMessage()
        Dim ex As New cEsporta
        ex.MyReportDocument = Report()
        ' The folder does not exist, so the write fails; with the default TipoEsporta, EsportaFile
        ' returns False with a message instead of throwing.
        Assert.False(ex.EsportaFile(Path.Combine(Path.GetTempPath(), "missing-" & Guid.NewGuid().ToString("N"), "x.pdf")))
        Assert.NotEmpty(ex.ExMessage)
    End Sub
End Class
