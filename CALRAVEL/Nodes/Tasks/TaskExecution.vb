' Ties a Task to a base task execution and, for polling commands, marks the command's var as
' read-requested from construction until Dispose. Dispose is Shadows, so only a call made through
' this type clears the flag.
Imports Peldedor.Calcara.Threading

Namespace Nodes.Tasks
	Public Class TaskExecution
		Inherits Peldedor.Calcara.Threading.Tasks.TaskExecution
		Private _task As Task

		Public Sub New(ByVal task As Task, ByVal priority As Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY, ByVal msecsTimeout As Double, ByVal asyncResultByTask As Boolean)
			MyBase.New(task, priority, msecsTimeout, asyncResultByTask)
			Me._task = task
			with task.Command
				If .PollRequest Then
					.Var.ReadRequested = True
				End If
			End With
		End Sub

		Public ReadOnly Property Task() As Task
			Get
				Return _task
			End Get
		End Property

		Public Shadows Sub Dispose()
			With _task.Command
				If .PollRequest Then
					.Var.ReadRequested = False
				End If
			End With
			MyBase.Dispose()
		End Sub
	End Class
End Namespace
