' Wraps a VR18 command in a framework task. Both constructors let TaskUtils build the command from
' the action, so an unsupported action fails during construction. The name starts empty, is
' computed from Command.ToString the first time Name is read, and is then cached.
Imports Peldedor.Galvalia

Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports System.Collections

Namespace VR18Nodes.TasksVR18
    ''' <summary>
    ''' Task specifico per il driver VR18.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TaskVR18
        Inherits Task

#Region "Constructors"
        Public Sub New(ByVal action As TASK_ACTION, _
                            ByVal driver As Driver, _
                            ByVal device As Device, _
                            ByVal var As Var)
            MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, Nothing))

            _name = String.Empty
        End Sub

        Public Sub New(ByVal action As TASK_ACTION, _
                        ByVal driver As Driver, _
                        ByVal device As Device, _
                        ByVal var As Var, _
                        ByVal args As ArrayList)
            MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, args))

            _name = String.Empty
        End Sub

#End Region 'Constructors

#Region "Properties"
        Private _name As String

        ''' <summary>
        ''' Restituisce il nome identificativo dell'oggetto.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property Name() As String
            Get
                ' An empty cache means the name has not been computed yet, so if ToString returns
                ' an empty string it is computed again on every read.
                If (_name.Length = 0) Then
                    _name = Me.Command.ToString()
                End If

                Return _name
            End Get
        End Property
#End Region 'Properties
    End Class

End Namespace
