' A Task whose command comes from CommandTaskForAction, built from the action, driver, device, var
' and optional args. An action that factory rejects makes it throw, so the Task is never built.
' Name is computed lazily from Command.ToString() on first read and cached in _name, which both
' constructors start empty.
Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks.TaskUtils

Namespace PowerMeterNodes.TasksPowerMeter

Public Class TaskPowerMeter
    Inherits Task

    Private _name As String

    Public Sub New(ByVal action As TASK_ACTION, ByVal driver As Driver, _
                   ByVal device As Device, ByVal var As Var)

        MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, Nothing))
        _name = String.Empty
    End Sub

    Public Sub New(ByVal action As TASK_ACTION, ByVal driver As Driver, _
                   ByVal device As Device, ByVal var As Var, ByVal args As ArrayList)

        MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, args))
        _name = String.Empty
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            ' An empty _name means not yet computed, so if Command.ToString() returns an empty
            ' string it is recomputed on every read.
            If _name.Length = 0 Then
                _name = Command.ToString()
            End If
            Return _name
        End Get
    End Property


End Class

End Namespace
