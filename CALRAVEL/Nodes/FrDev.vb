' Declares device monitor and status change callbacks visible only within the assembly. Also
' declares the contract for a device window: initialising it with a device, showing it modelessly
' or modally with an optional owner, closing it, and a Disposed event.
Namespace Nodes

    Namespace Devices

#Region "Enum Derivate"

        Friend Delegate Sub d_DeviceMonitorChanged(ByVal device As Device)
        Friend Delegate Sub d_DeviceStatusChanged(ByVal device As Device)

        Public Interface iDeviceWindow
            Sub Init(ByVal device As Device)
            Sub Show()
            Sub Show(ByVal owner As System.Windows.Forms.IWin32Window)
            Sub ShowDialog()
            Sub ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window)
            Sub Close()
            Event Disposed()

        End Interface

#End Region

    End Namespace

End Namespace
