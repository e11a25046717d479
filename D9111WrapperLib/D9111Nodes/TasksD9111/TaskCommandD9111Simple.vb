Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Adranon.Common.Attributes


Namespace D9111Nodes.TasksD9111

    ''' <summary>
    ''' Only this assembly, such as TaskUtils, can create instances. PollRequest is True for reads
    ''' and False for writes and lock tasks.
    ''' </summary>
    Public Class TaskCommandD9111Simple
        Inherits TaskCommand

        ''' <summary>
        ''' Constructor interne pour l'usine
        ''' </summary>
        ''' <param name="driver">New driver complet au moment de la création</param>
        ''' <param name="device">Device lié de façon unique à cette requête</param>
        ''' <param name="var">Variable à lire ou à écrire. Nothing pour une commande spéciale</param>
        Friend Sub New(driver As Driver, device As Device, var As Var, PollRequest As Boolean)
            MyBase.New(driver, device, var, PollRequest)
        End Sub

    End Class

End Namespace
