Imports Peldedor.Calcara.Threading
Namespace Nodes.Tasks
	Public Class TaskQueue
			Inherits Peldedor.Calcara.Threading.Tasks.TaskQueue

            Private _lockObj As Object = New Object

			Public Shadows Function Dequeue() As TaskExecution
				Return CType(MyBase.Dequeue, TaskExecution)
			End Function

			Public Shadows Function Item(ByVal index As Integer) As TaskExecution
				Return CType(MyBase.Item(index), TaskExecution)
			End Function

            Public Sub AbortTasks(ByVal e As CALRAVEL.Exceptions.CALRAVEL_ERR)
                AbortTasks(e, System.String.Empty)
            End Sub

            ''' <summary>
            ''' An empty DeviceAddress aborts every queued task; otherwise only tasks whose var is
            ''' on that device are aborted. All of them share one exception built from e. A task whose
            ''' cancel or dispose throws does not stop the others; the first such exception is thrown
            ''' once the loop is done.
            ''' </summary>
            Public Sub AbortTasks(ByVal e As CALRAVEL.Exceptions.CALRAVEL_ERR, ByVal DeviceAddress As String)

                ' _lockObj serializes AbortTasks calls only with each other.
                SyncLock (_lockObj)
                    Dim failure As Exception = Nothing
                    Try
                        Dim cwsexc As New Exceptions.CALRAVELException(e)
                        If (DeviceAddress.Length > 0) Then
                            Dim n As Integer = Me.Count
                            Dim tex As Tasks.TaskExecution
                            ' The loop walks backwards so Remove does not shift items not yet
                            ' visited.
                            For i As Integer = (n - 1) To 0 Step -1
                                ' A dequeue elsewhere may have shortened the queue since n was read.
                                If i >= Me.Count Then Continue For
                                Try
                                    tex = Me.Item(i)
                                    If (tex.Task.Command.Var.Address.DeviceAddress = DeviceAddress) Then
                                        Me.Remove(tex)
                                        tex.Task.Cancel(cwsexc)
                                        tex.Dispose()
                                    End If
                                Catch ex As Exception
                                    If failure Is Nothing Then failure = ex
                                End Try
                            Next
                        Else
                            Do While Me.Count > 0
                                Dim tex As Tasks.TaskExecution = Dequeue()
                                ' A dequeue elsewhere may have emptied the queue since Count was read.
                                If tex Is Nothing Then Exit Do
                                Try
                                    tex.Task.Cancel(cwsexc)
                                    tex.Dispose()
                                Catch ex As Exception
                                    If failure Is Nothing Then failure = ex
                                End Try
                            Loop
                        End If
                    Catch ex As Exception
                        If failure Is Nothing Then failure = ex
                    End Try
                    If failure IsNot Nothing Then Throw failure
                End SyncLock
            End Sub
	End Class
End Namespace
