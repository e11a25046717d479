' TaskCommand subclass that adds no behaviour and passes driver, device, var and the PollRequest
' flag straight to the base constructor.
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks

Namespace PowerMeterNodes.TasksPowerMeter
Public Class TaskCommandPowerMeterSimple
    Inherits TaskCommand

    Friend Sub New(ByVal driver As Driver, ByVal device As Device, _
                   ByVal var As Var, ByVal PollRequest As Boolean)
        MyBase.New(driver, device, var, PollRequest)
    End Sub
End Class
End Namespace
