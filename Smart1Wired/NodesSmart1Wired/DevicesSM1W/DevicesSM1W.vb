' Creates and registers one device object per device address on the SM1W node. The concrete device
' class comes from the model name carried by the variable address. Add returns the device already
' stored for an address, so later variables on the same device reuse it. Otherwise it builds a new
' device, initializes it and stores it.
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Exceptions
Imports Peldedor.Galvalia
Imports Peldedor.Adranon.ValueTypes
Namespace NodesSmart1Wired.DevicesSM1W
Public Class DevicesSM1W
	Inherits CALRAVEL.Nodes.Devices.Devices
	Public Overrides Function Add(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress) As CALRAVEL.Nodes.Devices.Device
		If Me.Contains(TheVarAddress.DeviceAddress) Then
			Return Me.Item(TheVarAddress.DeviceAddress)
		Else
			Dim oDev As CALRAVEL.Nodes.Devices.Device
			' The model string is parsed into DEVICE_MODEL_SM1W; any enum value not listed below
			' reaches Case Else, which throws ERR_UNSUPPORTED_DEVICE before anything is added.
			Dim eDeviceModel As DEVICE_MODEL_SM1W = EnumsEx.Value.StringToEnumItem(TheVarAddress.DeviceModel, eDeviceModel)
			Select Case eDeviceModel
				Case DEVICE_MODEL_SM1W.DM_ANALOG_PROBE
					oDev = New DeviceSM1WProbe
				Case DEVICE_MODEL_SM1W.DM_PT100DL
					oDev = New DeviceSM1WPT100DL
				Case DEVICE_MODEL_SM1W.DM_DIGITAL_7_IN
					oDev = New DeviceSM1WDigital7Input
				Case DEVICE_MODEL_SM1W.DM_RELE
					oDev = New DeviceSM1WRele
				Case DEVICE_MODEL_SM1W.DM_METEODL
					oDev = New DeviceSM1WMeteoDL
				Case DEVICE_MODEL_SM1W.DM_URT
					oDev = New DeviceSM1WURT
				Case DEVICE_MODEL_SM1W.DM_URT_DL
					oDev = New DeviceSM1WURTDL
				Case DEVICE_MODEL_SM1W.DM_UNKNOWN
					oDev = New DeviceSM1WUnknown
				Case Else
					Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_DEVICE)
			End Select
			' The device is initialized with this collection and its address before MyBase.Add
			' stores it.
			oDev.Init(Me, TheVarAddress)
			MyBase.Add(oDev)
			Return oDev
		End If
	End Function

	Public Overrides Sub Init(ByVal TheParent As Node)
		MyBase.InitBase(TheParent)

	End Sub

End Class
End Namespace
