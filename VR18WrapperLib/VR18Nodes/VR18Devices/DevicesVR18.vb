Namespace VR18Nodes.VR18Devices

    ''' <summary>
    ''' The VR18 units of a node, one per device address. The model string selects the device class.
    ''' </summary>
    Public Class DevicesVR18
        Inherits CALRAVEL.Nodes.Devices.Devices

        Public Overrides Function Add(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress) As CALRAVEL.Nodes.Devices.Device
            If Me.Contains(TheVarAddress.DeviceAddress) Then
                Return Me(TheVarAddress.DeviceAddress)
            End If

            Dim d As CALRAVEL.Nodes.Devices.Device
            Dim model As DEVICE_MODEL_VR18
            model = CType(Peldedor.Adranon.ValueTypes.EnumsEx.Value.StringToEnumItem(TheVarAddress.DeviceModel, model), DEVICE_MODEL_VR18)
            ' Only DM_VR18 yields a device. Any other model throws a CALRAVELException with
            ' ERR_UNSUPPORTED_DEVICE, and nothing is added to the collection.
            Select Case model
                Case DEVICE_MODEL_VR18.DM_VR18
                    d = New VR18Device.DeviceAnalogVR18
                Case Else
                    Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_UNSUPPORTED_DEVICE)
            End Select

            ' Init runs before MyBase.Add, so the device already has its parent and address when
            ' it joins the collection. A repeated address returns the device that is already held
            ' instead of creating another one.
            d.Init(Me, TheVarAddress)
            MyBase.Add(d)
            Return d
        End Function

        Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Node)
            ' The node parent is passed to InitBase and nothing else is set up here.
            MyBase.InitBase(TheParent)
        End Sub
    End Class

End Namespace
