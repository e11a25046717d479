' Wraps a TaskCommand in a threading-library task, so the command is reachable both through
' Command and through the base class. Cancel records the exception on the command under the write
' lock before it cancels the base task.
Imports Peldedor.Calcara.Threading

Namespace Nodes.Tasks
	Public MustInherit Class Task
		Inherits Peldedor.Calcara.Threading.Tasks.Task

		Protected _cmd As TaskCommand
		Private _oLock As New Peldedor.Calcara.Threading.ResourceLocks.OneManyResourceLock()

		Public MustOverride ReadOnly Property Name() As String

		Public Sub New(ByVal cmd As TaskCommand)
			Me._cmd = cmd
			MyBase.Command = _cmd
		End Sub

		Public ReadOnly Property Command() As TaskCommand
			Get
				Return _cmd
			End Get
		End Property
		''' <summary>
		''' Hides the base Timeout with a constant False, but only for callers that use this class's
		''' type.
		''' </summary>
		Public Overloads ReadOnly Property Timeout() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overloads Function Cancel(ByVal ex As CALRAVEL.Exceptions.CALRAVELException) As Boolean
			Using _oLock.WaitToWrite
				_cmd.SetExceptionEx(ex)
			End Using
			Return MyBase.Cancel()
		End Function

		Public Sub ReadLinkedResult(ByVal task As Task)
			Using _oLock.WaitToWrite
				_cmd.ReadLinkedResult(task.Command)
			End Using
		End Sub
	End Class
End Namespace
