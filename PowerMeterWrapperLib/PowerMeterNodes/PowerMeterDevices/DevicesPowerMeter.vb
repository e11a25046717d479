' Builds the device collection for a power meter node, creating one device per device address on
' demand as variables are added.
Option Explicit On

Imports PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices

Namespace PowerMeterNodes.PowerMeterDevices

Public Class DevicesPowerMeter
    Inherits CALRAVEL.Nodes.Devices.Devices

    Public Overrides Function Add( _
    ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress) As CALRAVEL.Nodes.Devices.Device

        ' An address already present returns its existing device, so all vars on one meter share
        ' one Device instance.
        If Me.Contains(TheVarAddress.DeviceAddress) Then
            Return Me(TheVarAddress.DeviceAddress)
        Else
            Dim d As CALRAVEL.Nodes.Devices.Device
            Dim model As DEVICE_MODEL_POWERMETER

            ' The configured model string selects the device class; any model other than
            ' DM_POWERMETER raises ERR_UNSUPPORTED_DEVICE and nothing is added.
            model = CType(Peldedor.Adranon.ValueTypes.EnumsEx.Value.StringToEnumItem(TheVarAddress.DeviceModel, model), _
                DEVICE_MODEL_POWERMETER)
            Select Case model
                Case DEVICE_MODEL_POWERMETER.DM_POWERMETER
                    d = New PowerMeterDevice.DeviceAnalogPowerMeter
                Case Else
                    Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_UNSUPPORTED_DEVICE)
            End Select

            ' The device is initialized with this collection as parent before it is added and
            ' returned.
            d.Init(Me, TheVarAddress)
            MyBase.Add(d)
            Return d
        End If
    End Function

    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Node)
        MyBase.InitBase(TheParent)
    End Sub
End Class

End Namespace
