Namespace Nodes.Devices

    ''' <summary>
    ''' Base form of the device windows: a header (pctHeader, lblHeader) and the device. Its
    ''' FormClosing event passes the arguments ByRef.
    ''' </summary>
    Public Class DeviceWindow
        Inherits System.Windows.Forms.Form
        Implements iDeviceWindow

        ''' <summary>
        ''' The ByRef argument lets a handler swap in a different FormClosingEventArgs, which
        ''' OnFormClosing then passes on to the base.
        ''' </summary>
        Public Delegate Sub FormClosingEventHandler(ByVal sender As Object, ByRef e As FormClosingEventArgs)
        ''' <summary>
        ''' Shadows hides Form.FormClosing for code that holds a DeviceWindow reference.
        ''' </summary>
        Public Shadows Event FormClosing As FormClosingEventHandler
        Private Event DeviceWindowDisposed() Implements iDeviceWindow.Disposed

        Protected _device As Device
        Protected pctHeader As PictureBox
        Protected lblHeader As Label

        ''' <summary>
        ''' The label is added before the picture box, so it sits in front of the white 48-pixel
        ''' header docked at the top.
        ''' </summary>
        Public Sub New()
            pctHeader = New PictureBox
            pctHeader.Dock = DockStyle.Top
            pctHeader.Height = 48
            pctHeader.BackColor = Color.White
            lblHeader = New Label
            lblHeader.AutoSize = True
            lblHeader.BackColor = Color.White
            lblHeader.Font = New Font(Me.Font.FontFamily, 12, FontStyle.Bold)
            lblHeader.Location = New Point(12, 14)
            Me.Controls.Add(lblHeader)
            Me.Controls.Add(pctHeader)
        End Sub

        ''' <summary>
        ''' device must not be Nothing. Overrides should call this so the title and header text are
        ''' set.
        ''' </summary>
        Public Overridable Sub Init(ByVal device As Device) Implements iDeviceWindow.Init
            _device = device
            Me.Text = device.Name
            lblHeader.Text = device.DeviceModel
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Raised first, so these handlers can set Cancel before the base's own FormClosing
            ' subscribers run.
            RaiseEvent FormClosing(Me, e)
            MyBase.OnFormClosing(e)
        End Sub

        ''' <summary>
        ''' Relays the form's Disposed as iDeviceWindow.Disposed, which Device uses to drop its
        ''' cached window.
        ''' </summary>
        Private Sub DeviceWindow_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
            RaiseEvent DeviceWindowDisposed()
        End Sub

        ''' <summary>
        ''' These members are private, so showing and closing are reachable only through
        ''' iDeviceWindow.
        ''' </summary>
        Private Sub ShowWindow() Implements iDeviceWindow.Show
            Me.Show()
        End Sub

        Private Sub ShowWindow(ByVal owner As IWin32Window) Implements iDeviceWindow.Show
            Me.Show(owner)
        End Sub

        Private Sub ShowWindowDialog() Implements iDeviceWindow.ShowDialog
            Me.ShowDialog()
        End Sub

        Private Sub ShowWindowDialog(ByVal owner As IWin32Window) Implements iDeviceWindow.ShowDialog
            Me.ShowDialog(owner)
        End Sub

        Private Sub CloseWindow() Implements iDeviceWindow.Close
            Me.Close()
        End Sub
    End Class

End Namespace
