Imports System.IO
Imports HelpLib
Imports Xunit

' The calls reach the HTML Help stand-in (stubs/HtmlHelp) through HelpLib.dll.config; it logs one line per call.
' CloseHelpWindows calls Application.DoEvents, so run under xvfb-run -a.
Public Class HelpTests
    ''' <summary>
    ''' Each test instance gets its own log file, so calls made by other tests or earlier runs never
    ''' show up in LogLines.
    ''' </summary>
    Private ReadOnly mLog As String = Path.Combine(Path.GetTempPath(), "hhctrl-" & Guid.NewGuid().ToString("N") & ".log")

    Public Sub New()
        ' Set before any help call, so every call this test makes is logged to this instance's
        ' file.
        Environment.SetEnvironmentVariable("HHCTRL_LOG", mLog)
        ' The bare file name is enough: the first test expects it in the log with the test's base
        ' directory in front.
        basHtmlHelp.HelpFile = "UtenteMDI.chm"
    End Sub

    ''' <summary>
    ''' Returns an empty array until the first call has created the log.
    ''' </summary>
    Private Function LogLines() As String()
        ' The shared help object's first use logs INITIALIZE into whichever test touches it first.
        Return If(File.Exists(mLog), File.ReadAllLines(mLog), New String() {}).Where(Function(l) Not l.StartsWith("INITIALIZE")).ToArray()
    End Function

    <Fact>
    Public Sub HelpMenuOpensContentsIndexAndSearchOfTheProgramHelpFile()
        Dim chm As String = AppDomain.CurrentDomain.BaseDirectory & "UtenteMDI.chm"
        basHtmlHelp.HTMLHelp.OpenTOC(basHtmlHelp.HelpFile, 501)
        basHtmlHelp.HTMLHelp.OpenIndex(basHtmlHelp.HelpFile, 501, "")
        basHtmlHelp.HTMLHelp.OpenSearch(basHtmlHelp.HelpFile, 501)
        Assert.Equal({"TOC caller=501 file=" & chm,
                      "INDEX caller=501 file=" & chm & " topic=",
                      "SEARCH caller=501 file=" & chm & " query= execute=1"}, LogLines())
    End Sub

    <Fact>
    Public Sub IndexKeywordAndFullPathArePassedAsGiven()
        basHtmlHelp.HTMLHelp.OpenIndex("/opt/help/Other.chm", 0, "Allarmi")
        Assert.Equal({"INDEX caller=0 file=/opt/help/Other.chm topic=Allarmi"}, LogLines())
    End Sub

    <Fact>
    Public Sub CloseHelpWindowsClosesOnlyTheCallersWindowsThenCloseAllTheRest()
        Dim help As New CHtmlHelp
        help.OpenTOC("", 11)
        help.OpenContext(10, "", 22)
        help.OpenTopic("intro.htm", "", 11)
        ' Counts the lines logged so far, so the next assertion only looks at CLOSE lines written
        ' by CloseHelpWindows.
        Dim opened As Integer = LogLines().Length
        ' Two of the three windows were opened with caller 11, so exactly two CLOSE lines are
        ' expected.
        help.CloseHelpWindows(11)
        Assert.Equal(2, LogLines().Skip(opened).Count(Function(l) l.StartsWith("CLOSE ")))
        ' Only the caller-22 window is still open, which brings the total number of CLOSE lines to
        ' three.
        help.CloseAll()
        Assert.Equal(3, LogLines().Count(Function(l) l.StartsWith("CLOSE ")))
        ' A second CloseAll logs no new CLOSE line, so windows that are already closed are not
        ' closed again.
        help.CloseAll()
        Assert.Equal(3, LogLines().Count(Function(l) l.StartsWith("CLOSE ")))
    End Sub
End Class
