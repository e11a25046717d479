' Keeps the D9111 device collection and creates its members on demand. Add returns the device
' already stored under the address's device key. Otherwise it parses the model string, builds the
' device for the one supported model, initialises it with this collection as parent and registers
' it. Any other model raises an unsupported-device exception.
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Adranon.ValueTypes
Imports D9111WrapperLib.D9111Nodes.D9111Drivers
Imports D9111WrapperLib.D9111Nodes.D9111Device

Namespace D9111Nodes.D9111Devices

    Public Class DevicesD9111
        Inherits Devices

#Region " Nodes.Nodes implementation "
        Public Overrides Function Add(ByVal TheVarAddress As VarAddress) As Device
            If Contains(TheVarAddress.DeviceAddress) Then
                Return Item(TheVarAddress.DeviceAddress)
            Else
                Dim oMyDeviceModel As DEVICE_MODEL_D9111
                oMyDeviceModel = EnumsEx.Value.StringToEnumItem(TheVarAddress.DeviceModel, oMyDeviceModel)
                Dim objD9111 As Device
                Select Case oMyDeviceModel
                    Case DEVICE_MODEL_D9111.DM_D9111
                        objD9111 = New DeviceAnalogD9111
                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_DEVICE)
                End Select
                ' Init runs before MyBase.Add, so the device is registered already bound to its
                ' parent and address.
                objD9111.Init(Me, TheVarAddress)
                MyBase.Add(objD9111)
                Return objD9111
            End If
        End Function

        Public Overrides Sub Init(ByVal TheParent As Node)
            MyBase.InitBase(TheParent)
        End Sub

#End Region

    End Class

End Namespace
