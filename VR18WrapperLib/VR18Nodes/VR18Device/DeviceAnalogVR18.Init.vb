' Initializes a VR18 field device. It records the model and origin as strings converted from their
' enum items, runs the base device initialization with the parent and the address, and only then
' names the device "VR18CR " followed by the address's full friendly form.
Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks

Imports Peldedor.Adranon.ValueTypes
Imports VR18WrapperLib.VR18Nodes.VR18Devices

Namespace VR18Nodes.VR18Device

    Partial Public Class DeviceAnalogVR18
        Inherits Device


#Region " DeskTop Addresses "


#End Region 'DeskTop Addresses

        ''' <summary>
        ''' Inizializza la classe.
        ''' </summary>
        ''' <param name="TheParent"></param>
        ''' <param name="TheVarAddress"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, _
                        ByVal TheVarAddress As VarAddress)

            With Peldedor.Adranon.ValueTypes.EnumsEx.Value
                _DeviceModel = .EnumItemToString(DEVICE_MODEL_VR18.DM_VR18)
                _enumDeviceModel = 1

                _DeviceOrigin = .EnumItemToString(DEVICE_ORIGIN_VR18.DO_FIELD)
            End With

            MyBase.InitBase(TheParent, TheVarAddress)

            Me.Name = "VR18CR " & TheVarAddress.FullFriendlyAddress

        End Sub


        Protected Overrides Sub Terminate()

        End Sub

    End Class

End Namespace
