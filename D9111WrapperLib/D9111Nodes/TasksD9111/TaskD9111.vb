' Builds a task around the command that TaskUtils.CommandTaskForAction creates for the given
' action, with the second constructor forwarding args and the first forwarding Nothing, and names
' the task after that command's text.
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars


Namespace D9111Nodes.TasksD9111

    Public Class TaskD9111
        Inherits Task

        Private _name As String

        Public Sub New(action As TASK_ACTION, driver As Driver, device As Device, var As Var)
            MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, Nothing))
            _name = String.Empty

        End Sub

        Public Sub New(action As TASK_ACTION, driver As Driver, device As Device, var As Var, args As ArrayList)
            MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, args))
            _name = String.Empty

        End Sub

        Public Overrides ReadOnly Property Name() As String
            Get
                ' The name is computed from Command.ToString() on first read and cached; an empty
                ' result keeps _name empty, so the next read tries again.
                If _name.Length() = 0 Then
                    _name = Command.ToString()

                End If

                Return _name

            End Get

        End Property

    End Class

End Namespace
