' Builds the commands behind SM1W tasks. Both TaskSM1W constructors hand their action, driver,
' device, variable and arguments to TaskUtils.CommandTaskForAction. That method maps the action to
' a TaskCommandSM1WSimple and records the action on it.
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Exceptions

Namespace NodesSmart1Wired.TasksSmart1Wired
Public Class TaskCommandSM1WSimple
	Inherits TaskCommand
	Friend Sub New(ByVal driver As Drivers.Driver, ByVal device As CALRAVEL.Nodes.Devices.Device, ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal PollRequest As Boolean)
		MyBase.New(driver, device, var, PollRequest)
	End Sub
End Class

Public Class TaskSM1W
	Inherits CALRAVEL.Nodes.Tasks.Task

	Private _name As String = String.empty

	Public Overrides ReadOnly Property Name() As String
		Get
			' The name is taken from the command's text on first read and then cached; an empty
			' string means it has not been computed yet.
			If _name.Length = 0 Then
				_name = Me.Command.ToString
			End If
			Return _name
		End Get
	End Property

	Public Sub New(ByVal action As TASK_ACTION, ByVal driver As Drivers.Driver, ByVal device As CALRAVEL.Nodes.Devices.Device, ByVal var As CALRAVEL.Nodes.Vars.Var)
		MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, Nothing))
    End Sub

	Public Sub New(ByVal action As TASK_ACTION, ByVal driver As Drivers.Driver, ByVal device As CALRAVEL.Nodes.Devices.Device, ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As ArrayList)
		MyBase.New(TaskUtils.CommandTaskForAction(action, driver, device, var, args))
	End Sub
End Class

Public Class TaskUtils
	Public Shared Function CommandTaskForAction(ByVal action As TASK_ACTION, ByVal driver As Drivers.Driver, ByVal device As CALRAVEL.Nodes.Devices.Device, ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As ArrayList) As TaskCommand
		Dim oTC As CALRAVEL.Nodes.Tasks.TaskCommand
		Select Case action
			' Poll actions build the command with PollRequest True, while get and set build it
			' with False.
			Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_POLL_VAR_DL
				oTC = New TaskCommandSM1WSimple(driver, device, var, True)
			Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_GET_VAR
				oTC = New TaskCommandSM1WSimple(driver, device, var, False)
			Case TASK_ACTION.TA_SET_VAR
				oTC = New TaskCommandSM1WSimple(driver, device, var, False)
				' Set copies every element of args into the command's Args; the four-argument
				' constructor passes Nothing, which makes GetRange fail here.
				oTC.Args.AddRange(args.GetRange(0, args.Count))
			Case Else
				Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "Task Action")
		End Select
		oTC.Action = action
		Return oTC

	End Function
End Class
End Namespace
