' Shows a webcam picture in PictureBox1, either from a local device streamed by cWebCam or by
' polling an image URI over the network. Local mode hands the same mHwnd field to OpenStream,
' ResizeStream, CloseStream and SaveImageWindow. Network mode is timer-driven: each Timer1 tick
' disables the timer and starts one async download. The DownloadComplete and DownloadError
' handlers re-enable it, so at most one download runs at a time. Every failure message goes to
' Label1, which is hidden again once a frame or resize succeeds.
Imports System.IO

Public Class fWebCam

    Private mDevice As Integer
    Private mIsNetwork As Boolean
    Private mImageUri As String
    Private mAbilitaCredenziali As Boolean
    Private mUserName As String
    Private mPassword As String
    Private mDomain As String
    ''' <summary>
    ''' In network mode this becomes the Timer1 interval in milliseconds, but only after the first
    ''' frame arrives.
    ''' </summary>
    Private mRate As Integer = 100
    Private mExportDir As String
    ''' <summary>
    ''' Set to False by the first network frame and never reset, so only that frame resizes the
    ''' form.
    ''' </summary>
    Private mFirst As Boolean = True
    ''' <summary>
    ''' WithEvents lets the DownloadComplete and DownloadError handlers below attach to this
    ''' instance.
    ''' </summary>
    Private WithEvents mWebCam As New cWebCam

#Region "Properties"

    Private mHwnd As Integer
    ' Parametri Da Impostare
    Public Property Device() As Integer
        Get
            Return mDevice
        End Get
        Set(ByVal Value As Integer)
            mDevice = Value
        End Set
    End Property
    Public Property IsNetwork() As Boolean
        Get
            Return mIsNetwork
        End Get
        Set(ByVal Value As Boolean)
            mIsNetwork = Value
        End Set
    End Property
    Public Property ImageUri() As String
        Get
            Return mImageUri
        End Get
        Set(ByVal Value As String)
            mImageUri = Value
        End Set
    End Property
    Public Property Rate() As Integer
        Get
            Return mRate
        End Get
        Set(ByVal Value As Integer)
            mRate = Value
        End Set
    End Property
    Public Property ExportDir() As String
        Get
            Return mExportDir
        End Get
        Set(ByVal Value As String)
            mExportDir = Value
        End Set
    End Property
    Public Property AbilitaCredenziali() As Boolean
        Get
            Return mAbilitaCredenziali
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaCredenziali = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return mUserName
        End Get
        Set(ByVal Value As String)
            mUserName = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property
    Public Property Domain() As String
        Get
            Return mDomain
        End Get
        Set(ByVal Value As String)
            mDomain = Value
        End Set
    End Property
    ' **********************************************************

#End Region

#Region "Functions"

    ''' <summary>
    ''' The mode and its settings must already be set, through the properties or
    ''' StartLocal/StartNetwork. In network mode the first tick always fires after 100 ms, whatever
    ''' Rate is.
    ''' </summary>
    Public Sub Start()
        If mIsNetwork Then
            Timer1.Interval = 100
            Timer1.Start()
        Else
            If Not mWebCam.OpenStream(mDevice, PictureBox1, mHwnd, mRate) Then
                Label1.Visible = True
                Label1.Text = mWebCam.ExMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites any Device and Rate set through the properties before starting.
    ''' </summary>
    Public Sub StartLocal(ByVal iDevice As Integer, ByVal iRate As Integer)
        mRate = iRate
        mDevice = iDevice
        mIsNetwork = False
        Start()
    End Sub

    ''' <summary>
    ''' Overwrites every network setting set through the properties, then starts polling.
    ''' </summary>
    Public Sub StartNetwork(ByVal iImageUri As String, ByVal iRate As Integer, ByVal iAbilitaCredenziali As Boolean, _
                            ByVal iUserName As String, ByVal iPassword As String, ByVal iDomain As String)
        mRate = iRate
        mImageUri = iImageUri
        mAbilitaCredenziali = iAbilitaCredenziali
        mUserName = iUserName
        mPassword = iPassword
        mDomain = iDomain
        mIsNetwork = True
        Start()
    End Sub

#End Region

    Private Sub fWebCam_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Network mode only needs its timer stopped. Local mode must close the stream through
        ' mHwnd.
        If mIsNetwork Then
            Timer1.Stop()
        Else
            mWebCam.CloseStream(mHwnd)
        End If
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        ' Network frames are simply assigned to PictureBox1.Image, so only the local stream needs
        ' resizing.
        If Not mIsNetwork Then
            If mWebCam.ResizeStream(mHwnd, PictureBox1) Then
                If Label1.Visible = True Then Label1.Visible = False
            Else
                Label1.Visible = True
                Label1.Text = mWebCam.ExMessage
            End If
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The timer is disabled before the request so that a slow download is not overlapped by
        ' the next tick.
        Timer1.Enabled = False
        ' False means the request could not be started and no event will follow, so the timer is
        ' re-enabled here to retry on the next interval.
        If Not mWebCam.AsyncGetImageFromNetwork(mImageUri, mAbilitaCredenziali, mUserName, mPassword, mDomain) Then
            Timer1.Enabled = True
            Label1.Visible = True
            Label1.Text = mWebCam.ExMessage
        End If

    End Sub

    Private Sub mWebCam_DownloadComplete(ByVal sender As Object, ByRef ms As System.IO.MemoryStream) Handles mWebCam.DownloadComplete
        Try
            If Label1.Visible = True Then Label1.Visible = False
            Dim FullImage As Image
            ' A copy, because Mono draws nothing of a decoded frame shown at its own size.
            FullImage = New Bitmap(Image.FromStream(ms))
            ' The form keeps its current margin around the picture box. For example, a 660x520
            ' form holding a 640x480 box gives a delta of 20x40, so a 320x240 frame resizes the
            ' form to 340x280.
            If mFirst Then
                mFirst = False
                ' From here on, polling uses Rate instead of the initial 100 ms.
                Timer1.Interval = mRate
                Dim deltaSize As Size
                deltaSize = Me.Size - PictureBox1.Size
                Me.Size = FullImage.Size + deltaSize
            End If
            PictureBox1.Image = FullImage
        Catch ex As Exception
            Label1.Visible = True
            Label1.Text = ex.Message
        Finally
            ' Runs even when decoding fails, so a bad frame does not stop polling.
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub mWebCam_DownloadError(ByVal sender As Object, ByRef Ex As System.Exception) Handles mWebCam.DownloadError
        Label1.Visible = True
        Label1.Text = Ex.Message
        ' Polling resumes after a failed download as well.
        Timer1.Enabled = True
    End Sub


    Dim MyMenu As ContextMenuStrip
    Dim TSIShot As ToolStripMenuItem
    ''' <summary>
    ''' The context menu is built in code with a single "Shot" item wired to ClickShot.
    ''' </summary>
    Private Sub fWebCam_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MyMenu = New ContextMenuStrip
        MyMenu.Items.Clear()
        TSIShot = MyMenu.Items.Add("Shot")
        AddHandler TSIShot.Click, AddressOf ClickShot
        PictureBox1.ContextMenuStrip = MyMenu
    End Sub

    ''' <summary>
    ''' Saves the current picture as a BMP file. Network mode writes PictureBox1.Image directly;
    ''' before the first frame that image is Nothing, and the resulting exception is shown in the
    ''' message box. Local mode asks cWebCam to save through mHwnd instead.
    ''' </summary>
    Private Sub ClickShot(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sImageName As String = ""
        SaveFileDialog1.InitialDirectory = mExportDir
        SaveFileDialog1.FileName = "Shot"
        SaveFileDialog1.Filter = "Bitmap (*.bmp)|*.bmp"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If SaveFileDialog1.FileName <> "" Then
                Try
                    sImageName = SaveFileDialog1.FileName
                    If mIsNetwork Then
                        PictureBox1.Image.Save(sImageName, System.Drawing.Imaging.ImageFormat.Bmp)
                    Else
                        ' A False result reports cWebCam's own message rather than throwing.
                        If Not mWebCam.SaveImageWindow(mHwnd, sImageName) Then MsgBox(mWebCam.ExMessage, MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                End Try
            End If
        End If
    End Sub

End Class
