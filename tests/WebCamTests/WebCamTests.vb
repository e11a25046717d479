Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports WebCam
Imports Xunit

' Runs the camera stand-in (stubs/WebCamServer) on a free 127.0.0.1 port; the form tests need xvfb-run -a.
Public Class WebCamTests
    Implements IDisposable

    Private ReadOnly mServer As Process
    Private ReadOnly mUrl As String

    Public Sub New()
        ' Port 0 lets the system pick a free port. The listener is stopped so the server can bind
        ' that port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' The server gets the port, then the user name and password that the requests must send.
        Dim psi As New ProcessStartInfo("python3", String.Format("""{0}"" {1} cam secret", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "webcam_server.py"), port))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mServer = Process.Start(psi)
        mServer.StandardOutput.ReadLine() ' "camera on ..." once it listens
        mUrl = String.Format("http://127.0.0.1:{0}/image.png", port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mServer.Kill()
        ' Waits for the stub to exit after killing it, so it cannot outlive the test class.
        mServer.WaitForExit()
    End Sub

    ''' <summary>
    ''' Polls for up to 10 seconds while pumping messages, and returns the condition's final value
    ''' so the caller can assert on it.
    ''' </summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean)) As Boolean
        Dim sw = Stopwatch.StartNew()
        While Not cond() AndAlso sw.ElapsedMilliseconds < 10000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return cond()
    End Function

    <Fact>
    Public Sub GetImageFromNetworkFetchesAFreshFrameWithCredentials()
        Dim cam As New cWebCam
        Dim ms1 As MemoryStream = Nothing, ms2 As MemoryStream = Nothing
        Assert.True(cam.GetImageFromNetwork(mUrl, True, "cam", "secret", "", ms1))
        Assert.True(cam.GetImageFromNetwork(mUrl, True, "cam", "secret", "", ms2))
        Assert.Equal(New Size(320, 240), Image.FromStream(ms1).Size)
        ' Two requests must give different bytes, so each call fetches a new frame.
        Assert.NotEqual(ms1.ToArray(), ms2.ToArray())
    End Sub

    <Fact>
    Public Sub CredentialsOfAnEarlierCallAreNotSentWithTheFlagOff()
        Dim cam As New cWebCam
        Dim ms As MemoryStream = Nothing
        Assert.True(cam.GetImageFromNetwork(mUrl, True, "cam", "secret", "", ms))
        ' With the flag off and empty credentials, the call must fail with 401, so the earlier
        ' login is not reused.
        Assert.False(cam.GetImageFromNetwork(mUrl, False, "", "", "", ms))
        Assert.Contains("401", cam.ExMessage)
    End Sub

    <Fact>
    Public Sub WrongPasswordFailsWithMessage()
        Dim cam As New cWebCam
        Dim ms As MemoryStream = Nothing
        Assert.False(cam.GetImageFromNetwork(mUrl, True, "cam", "wrong", "", ms))
        Assert.Contains("401", cam.ExMessage)
    End Sub

    <Fact>
    Public Sub NetworkCameraWindowShowsFramesAndShotSavesTheCurrentOne()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "webcam-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim f As New fWebCam
        f.ExportDir = dir
        f.Show()
        Dim pic As PictureBox = f.Controls.OfType(Of PictureBox)().Single()
        ' Delta is the window's size beyond the picture box. It should stay the same when the
        ' window fits itself to the frame.
        Dim delta As Size = f.Size - pic.Size
        f.StartNetwork(mUrl, 50, True, "cam", "secret", "")
        Assert.True(WaitFor(Function() pic.Image IsNot Nothing))
        ' After the first frame the window is sized so the picture box holds exactly 320 by 240.
        Assert.Equal(New Size(320, 240) + delta, f.Size)
        Dim first As Image = pic.Image
        ' A different Image object means a later frame replaced the first.
        Assert.True(WaitFor(Function() pic.Image IsNot first))

        ' Shot opens the save dialog; a timer presses its OK button as a user would.
        Dim ok As New Timer With {.Interval = 300}
        AddHandler ok.Tick, Sub()
                                For Each d As Form In Application.OpenForms
                                    ' The timer stops before clicking, so it confirms only one
                                    ' dialog.
                                    If d.Modal AndAlso d.AcceptButton IsNot Nothing Then ok.Stop() : d.AcceptButton.PerformClick() : Exit For
                                Next
                            End Sub
        ok.Start()
        pic.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Shot").PerformClick()
        ' The dialog is confirmed unchanged, so the file must appear as Shot.bmp in ExportDir.
        Dim shot As String = Path.Combine(dir, "Shot.bmp")
        Assert.True(File.Exists(shot))
        Using bmp As New Bitmap(shot)
            Assert.Equal(New Size(320, 240), bmp.Size)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub ShotBeforeAnyFrameTellsTheUserNothingWasSaved()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "webcam-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim f As New fWebCam
        f.ExportDir = dir
        f.Show()
        Dim pic As PictureBox = f.Controls.OfType(Of PictureBox)().Single()
        f.StartNetwork(mUrl, 50, True, "cam", "wrong", "") ' every request is refused, so no frame arrives

        ' The save dialog is confirmed, and the message box closed with its text kept.
        Dim msg As New List(Of String)
        ConDialoghi(Sub() pic.ContextMenuStrip.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Shot").PerformClick(), Path.Combine(dir, "Shot.bmp"), msg)
        ' With no frame, the picture stays empty, no file is written and exactly one message box
        ' appears.
        Assert.Null(pic.Image)
        Assert.False(File.Exists(Path.Combine(dir, "Shot.bmp")))
        Assert.Single(msg)
        f.Close()
    End Sub
End Class
