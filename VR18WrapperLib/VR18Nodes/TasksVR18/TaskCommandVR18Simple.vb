' Adds nothing to TaskCommand, and its Friend constructor limits creation to this assembly, where
' TaskUtils passes True for reads and False for writes.
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks

Namespace VR18Nodes.TasksVR18
    Public Class TaskCommandVR18Simple
        Inherits TaskCommand

#Region "Constructors"
        Friend Sub New(ByVal driver As Driver, ByVal device As Device, ByVal var As Var, ByVal PollRequest As Boolean)
            MyBase.New(driver, device, var, PollRequest)
        End Sub

#End Region 'Constructors
    End Class
End Namespace
