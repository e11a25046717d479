' Defines a simulated analog variable for an SM1W device, adding only a public Initialized flag to
' SimVarAnalog.
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Simulate

Public Class SimVarDlSM1W
	Inherits SimVarAnalog

	Public Initialized As Boolean

	Friend Sub New(ByVal TheParent As CALRAVEL.Nodes.Devices.Device, ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
		MyBase.New(TheParent, TheVarAddress)
	End Sub
End Class
