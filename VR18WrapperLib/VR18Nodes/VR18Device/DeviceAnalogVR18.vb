' Holds fields for one part of an analog device class built on the library's Device base, and
' overrides its variable-change hook with an empty body.
Imports CALRAVEL
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars

Namespace VR18Nodes.VR18Device
    Partial Public Class DeviceAnalogVR18
        Inherits CALRAVEL.Nodes.Devices.Device

#Region "Переменные"
        Private m_bTracing As Boolean

        Private _DeviceModel As String
        Private _enumDeviceModel As Int16


        Private _DeviceOrigin As String
#End Region

        ''' <summary>
        ''' The base implementation is not called, so any variable change reaching this class gets
        ''' no response here.
        ''' </summary>
        Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
        End Sub
    End Class
End Namespace
