' Wraps the Windows video-capture library (avicap32) and an HTTP client so callers can list
' capture drivers, show a live preview inside a PictureBox, save a still frame as a DIB file, and
' fetch an image over the network. A preview starts with OpenStream, which hands back the capture
' window handle; the caller keeps that handle and passes it to ResizeStream, SaveImageWindow and
' CloseStream. Every public method traps exceptions, returns False on failure and leaves the text
' in ExMessage. Network downloads share one WebClient; the asynchronous path reports back through
' the DownloadComplete and DownloadError events.
Option Strict On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Public Class cWebCam

#Region "API HELPER FUNCTIONS"

    Private Const WM_USER As Integer = &H400
    ''' <summary>
    ''' Capture messages are offsets from WM_USER (&amp;H400); for example WM_CAP_DRIVER_CONNECT is
    ''' &amp;H400 + 10 = &amp;H40A.
    ''' </summary>
    Private Const WM_CAP_START As Integer = WM_USER
    Private Const WM_CAP_SET_SCALE As Integer = (WM_CAP_START + 53)
    Private Const WM_CAP_SET_PREVIEWRATE As Integer = (WM_CAP_START + 52)
    Private Const WM_CAP_DRIVER_CONNECT As Integer = (WM_CAP_START + 10)
    Private Const WM_CAP_SET_PREVIEW As Integer = (WM_CAP_START + 50)
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000
    Private Const HWND_BOTTOM As Integer = 1
    Private Const WM_CAP_FILE_SAVEDIB As Integer = (WM_CAP_START + 25)
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOSIZE As Integer = 1
    Private Const SWP_NOZORDER As Integer = &H4

    Public Declare Function capGetDriverDescriptionA Lib "avicap32.dll" _
    (ByVal wDriver As Short, _
     ByVal lpszName As String, _
     ByVal cbName As Integer, _
     ByVal lpszVer As String, _
     ByVal cbVer As Integer) As Boolean

    Public Declare Function capCreateCaptureWindowA Lib "avicap32.dll" _
    (ByVal lpszWindowName As String, _
     ByVal dwStyle As Integer, _
     ByVal x As Integer, _
     ByVal y As Integer, _
     ByVal nWidth As Integer, _
     ByVal nHeight As Integer, _
     ByVal hWndParent As Integer, _
     ByVal nID As Integer) As Integer

    ''' <summary>
    ''' lParam is marshalled AsAny so one declaration can send either the integer 0 or a String
    ''' path, as WM_CAP_FILE_SAVEDIB requires.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" _
    Alias "SendMessageA" _
    (ByVal hwnd As Integer, _
     ByVal wMsg As Integer, _
     ByVal wParam As Integer, _
     <MarshalAs(UnmanagedType.AsAny)> ByVal lParam As Object) As Integer

    Public Declare Function DestroyWindow Lib "user32" _
    (ByVal hndw As Integer) As Boolean

    Public Declare Function SetWindowPos Lib "user32" _
    (ByVal hwnd As Integer, _
     ByVal hWndInsertAfter As Integer, _
     ByVal x As Integer, _
     ByVal y As Integer, _
     ByVal cx As Integer, _
     ByVal cy As Integer, _
     ByVal wFlags As Integer) As Integer
#End Region

    ''' <summary>
    ''' Filled by GetDevices; the list index of each entry matches the driver number passed as
    ''' iDevice elsewhere.
    ''' </summary>
    Private mDevices As New List(Of String)
    ''' <summary>
    ''' Holds the last error message; it is never cleared on success, so read it only after a method
    ''' returned False.
    ''' </summary>
    Private mExMessage As String

    ''' <summary>
    ''' Shared by the synchronous and asynchronous downloads, so credentials set by one call carry
    ''' over until the next call resets them.
    ''' </summary>
    Private WithEvents mClient As New System.Net.WebClient

    Public Event DownloadComplete(ByVal sender As Object, ByRef ms As System.IO.MemoryStream)
    Public Event DownloadError(ByVal sender As Object, ByRef Ex As System.Exception)


    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    Public ReadOnly Property Devices() As List(Of String)
        Get
            Return mDevices
        End Get
    End Property


    Public Function GetDevices() As Boolean
        ' RESTITUISCE LA DESCRIZIONE DEL DISPOSITIVO
        Dim isContinue As Boolean
        Dim sName As String
        Dim sVer As String
        Dim DriverNum As Short
        Dim b As Boolean

        ' The API writes into these fixed 100-character buffers, matching the 100 passed as cbName
        ' and cbVer; Trim removes the unused padding.
        sName = Space(100)
        sVer = Space(100)
        DriverNum = 0
        isContinue = True

        mDevices.Clear()

        ' Driver numbers are probed from 0 upward until the API returns False; with drivers at 0
        ' and 1, the probe of 2 fails and Devices ends with two entries. If no driver exists the
        ' list stays empty, yet the method still returns True.
        Do
            Try
                b = capGetDriverDescriptionA(DriverNum, sName, 100, sVer, 100)
                If b = True Then
                    mDevices.Add(sName.Trim)
                End If
                DriverNum = CShort(DriverNum + 1)
            Catch ex As Exception
                isContinue = False
                mExMessage = ex.Message
                Exit Do
            End Try
        Loop While b = True

        Return isContinue
    End Function


    ''' <summary>
    ''' Does a one-shot capture: a capture window is built on a new PictureBox that is never placed
    ''' on a form, connected to driver iDevice, told to write the current frame to Path, then
    ''' destroyed. Only exceptions make it return False, so a failed connect or save still returns
    ''' True.
    ''' </summary>
    Public Function SaveImage(ByVal iDevice As Integer, ByVal Path As String) As Boolean
        ' SALVA FILE DI IMAGINE
        Dim isContinue As Boolean = True
        Dim iHwnd As Integer
        Dim pb As PictureBox

        pb = New PictureBox

        Try
            iHwnd = capCreateCaptureWindowA(iDevice.ToString, WS_VISIBLE Or WS_CHILD, 0, 0, 640, 480, pb.Handle.ToInt32, 0)
            ' CONNETTE AL DRIVER
            SendMessage(iHwnd, WM_CAP_DRIVER_CONNECT, iDevice, 0)

            ' SALVA FILE DI IMMEAGINE
            SendMessage(iHwnd, WM_CAP_FILE_SAVEDIB, 0, Path)
            ' DISTRUGGE WINDOWS FLOAT
            DestroyWindow(iHwnd)
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function


    ''' <summary>
    ''' Saves a frame from a preview already opened by OpenStream, using the handle it returned
    ''' instead of creating a new capture window.
    ''' </summary>
    Public Function SaveImageWindow(ByVal ihHwnd As Integer, ByVal Path As String) As Boolean
        ' SALVA FILE DI IMAGINE PARTENDO DALL'HANDLE
        Dim isContinue As Boolean = True
        Dim pb As PictureBox

        pb = New PictureBox

        Try
            ' SALVA FILE DI IMMEAGINE
            SendMessage(ihHwnd, WM_CAP_FILE_SAVEDIB, 0, Path)
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function


    ''' <summary>
    ''' The capture window is created as a child of PicBox and sized to it; iHwnd is set even when
    ''' the connect fails, so callers should still close it.
    ''' </summary>
    Public Function OpenStream(ByVal iDevice As Integer, ByVal PicBox As PictureBox, ByRef iHwnd As Integer, ByVal Rate As Integer) As Boolean
        ' APRE LO STREAM NELLA FINESTRA PRESCELTA
        ' iHWND VIENE RESTITUITA PER CHIUDERE LO STREAM
        Dim isContinue As Boolean = True
        Dim iConnect As Integer
        Try
            ' CREA LE FLOTING WINDOWS
            iHwnd = capCreateCaptureWindowA(iDevice.ToString, WS_VISIBLE + WS_CHILD, 0, 0, PicBox.Width, PicBox.Height, PicBox.Handle.ToInt32, 0)
            ' CONNETTE AL DRIVER
            iConnect = SendMessage(iHwnd, WM_CAP_DRIVER_CONNECT, iDevice, 0)
            ' A nonzero reply from WM_CAP_DRIVER_CONNECT means the driver attached; only then are
            ' scaling, preview rate and preview turned on.
            If iConnect > 0 Then
                SendMessage(iHwnd, WM_CAP_SET_SCALE, -1, 0)
                ' Rate is the preview interval in milliseconds, so 66 gives about 15 frames per
                ' second; wParam -1 on the scale and preview messages is a nonzero value meaning
                ' on.
                SendMessage(iHwnd, WM_CAP_SET_PREVIEWRATE, Rate, 0)
                SendMessage(iHwnd, WM_CAP_SET_PREVIEW, -1, 0)
                ' SWP_NOMOVE and SWP_NOZORDER keep the position and Z order, so only the size
                ' changes and HWND_BOTTOM has no effect.
                SetWindowPos(iHwnd, HWND_BOTTOM, 0, 0, PicBox.Width, PicBox.Height, SWP_NOMOVE Or SWP_NOZORDER)
            Else
                isContinue = False
                mExMessage = "Not Connected!"
            End If
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function


    Public Function CloseStream(ByVal ihHwnd As Integer) As Boolean
        ' CHIUDE LO STREAM 
        Dim isContinue As Boolean = True
        Try
            ' After this the handle is invalid and must not be passed to ResizeStream or
            ' SaveImageWindow again.
            DestroyWindow(ihHwnd)
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function

    Public Function ResizeStream(ByVal ihHwnd As Integer, ByVal PicBox As PictureBox) As Boolean
        ' RIDIMENSIONA LO STREAM 
        Dim isContinue As Boolean = True
        Try
            ' Call after PicBox changes size so the preview window matches it again; the same
            ' flags as OpenStream apply.
            SetWindowPos(ihHwnd, HWND_BOTTOM, 0, 0, PicBox.Width, PicBox.Height, SWP_NOMOVE Or SWP_NOZORDER)
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function

    Public Function AsyncGetImageFromNetwork(ByVal iImage As String, ByVal mAbilitaCredenziali As Boolean, ByVal mUserName As String, ByVal mPassword As String, ByVal mDomain As String) As Boolean
        ' PRENDE L'IMMAGINE DALLA RETE ASINCRONA
        Dim isContinue As Boolean
        Try
            isContinue = True

            ' mClient is shared, so when the flag is False the credentials of an earlier call
            ' are cleared and none are sent.
            If mAbilitaCredenziali = True Then
                If mDomain = "" Then
                    mClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                Else
                    mClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword, mDomain)
                End If
            Else
                mClient.Credentials = Nothing
            End If

            ' Returns as soon as the request starts; True only means it was issued, and the image
            ' arrives later through the completion handler.
            mClient.DownloadDataAsync(New Uri(iImage))
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function

    Private Sub mClient_DownloadDataCompleted(sender As Object, e As System.Net.DownloadDataCompletedEventArgs) Handles mClient.DownloadDataCompleted
        Try
            ' A cancelled download can have e.Error set to Nothing, so DownloadError handlers must
            ' allow a null exception.
            If e.Cancelled Or Not (e.Error Is Nothing) Then
                RaiseEvent DownloadError(Me, e.Error)

                Exit Sub
            End If

            ' The stream wraps the downloaded bytes and is handed to subscribers of
            ' DownloadComplete.
            Dim ms As New System.IO.MemoryStream(e.Result)

            RaiseEvent DownloadComplete(Me, ms)
        Catch ex As Exception
            ' An exception thrown while building the stream or inside a DownloadComplete handler
            ' is reported as DownloadError.
            RaiseEvent DownloadError(Me, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Blocks until the download finishes; ms is assigned only on success, so on failure the
    ''' caller's stream keeps its previous value.
    ''' </summary>
    Public Function GetImageFromNetwork(ByVal iImage As String, ByVal mAbilitaCredenziali As Boolean, ByVal mUserName As String, ByVal mPassword As String, ByVal mDomain As String, ByRef ms As System.IO.MemoryStream) As Boolean
        ' PRENDE L'IMMAGINE DALLA RETE
        Dim isContinue As Boolean
        Try
            isContinue = True

            If mAbilitaCredenziali = True Then
                If mDomain = "" Then
                    mClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword)
                Else
                    mClient.Credentials = New System.Net.NetworkCredential(mUserName, mPassword, mDomain)
                End If
            Else
                mClient.Credentials = Nothing
            End If

            ms = New System.IO.MemoryStream(mClient.DownloadData(New Uri(iImage)))
        Catch ex As Exception
            isContinue = False
            mExMessage = ex.Message
        End Try

        Return isContinue
    End Function
End Class
