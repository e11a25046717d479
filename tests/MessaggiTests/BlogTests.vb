Imports System.IO
Imports UtenteMDI.ServizioBlog
Imports Xunit

' UtenteMDI's ServizioBlog proxy (its files, linked in) against the blog service stand-in (stubs/BlogService).
Public Class BlogTests
    Implements IDisposable

    ''' <summary>
    ''' A unique record file per instance, so each test reads only its own requests.
    ''' </summary>
    Private ReadOnly mRecord As String = Path.Combine(Path.GetTempPath(), "blog-" & Guid.NewGuid().ToString("N") & ".jsonl")
    Private ReadOnly mPort As Integer = PortaLibera()
    Private ReadOnly mBlog As Process

    Public Sub New()
        ' Port 0 makes Avvia wait for the script's first output line instead of polling the port.
        mBlog = Avvia("blog_service.py", 0, mPort.ToString(), mRecord)
    End Sub

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test starts and kills its own service
    ''' process.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(mBlog)
    End Sub

    <Fact>
    Public Sub RecordAndAlarmsReachTheServiceWhichAnswersOk()
        ' The proxy is pointed at the local service on this instance's port.
        Dim s As New Service With {.Url = "http://127.0.0.1:" & mPort & "/Service.asmx"}
        Dim rec As New cRecord With {.FullAddress = "T1", .UM = "C", .Descr = "Cella 1", .Value = 4.5F, .ValueDate = New Date(2026, 3, 1, 8, 30, 0), .MaxValueEnabled = True, .MaxValue = 8, .PublishToWeb = True}
        Dim al As New cAllarme With {.FullAddress = "T1", .AlDescr = "T1 High Alarm", .AlStartDate = New Date(2026, 3, 1, 8, 0, 0), .AlStartValue = 8}
        Assert.Equal("OK", s.InserisciRecord("BLOG_SERVICE_KEY", 7, {rec}))
        Assert.Equal("OK", s.InserisciAllarme("BLOG_SERVICE_KEY", 7, {al}))
        ' An empty array still sends a request, which is recorded with an empty items list.
        Assert.Equal("OK", s.UpdateAllarme("BLOG_SERVICE_KEY", 7, New cAllarme() {}))
        Dim righe As String() = File.ReadAllLines(mRecord)
        Assert.Equal(3, righe.Length)
        ' The service records numbers as strings and the date as local ISO time without a zone, in
        ' the property order checked here.
        Assert.StartsWith("{""op"": ""InserisciRecord"", ""pass"": ""BLOG_SERVICE_KEY"", ""idblog"": 7, ""items"": [{""FullAddress"": ""T1"", ""UM"": ""C"", ""Descr"": ""Cella 1"", ""Value"": ""4.5"", ""ValueDate"": ""2026-03-01T08:30:00""", righe(0))
        Assert.Contains("""MaxValueEnabled"": ""true"", ""MaxValue"": ""8""", righe(0))
        Assert.StartsWith("{""op"": ""InserisciAllarme"", ""pass"": ""BLOG_SERVICE_KEY"", ""idblog"": 7, ""items"": [{""FullAddress"": ""T1"", ""AlDescr"": ""T1 High Alarm""", righe(1))
        Assert.Equal("{""op"": ""UpdateAllarme"", ""pass"": ""BLOG_SERVICE_KEY"", ""idblog"": 7, ""items"": []}", righe(2))
    End Sub
End Class
