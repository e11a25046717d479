' Node type for D9111 networks. Init wires in DriverD9111 and DevicesD9111 as the node's driver
' and device collection. PollDevices queues a poll task for each stale variable on eligible
' devices. TaskExecuted traces each finished task. When processing a failed task itself raises an
' error, it attaches that error, removes the task and rethrows.
Imports System.Threading

Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Drivers

Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Galvalia.NetTrace

Imports D9111WrapperLib.D9111Nodes.D9111Devices
Imports D9111WrapperLib.D9111Nodes.D9111Drivers
Imports D9111WrapperLib.D9111Nodes.TasksD9111

Namespace D9111Nodes

    Public Class NodeD9111
        Inherits Node

        ''' <summary>
        ''' Only stored and returned by Tracing; nothing in this class reads it.
        ''' </summary>
        Private _bTracing As Boolean

#Region " Nodes.Node implementation "

        Public Overrides Property Tracing() As Boolean
            Get
                Return _bTracing
            End Get
            Set(ByVal Value As Boolean)
                _bTracing = Value
            End Set
        End Property

        Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Nodes, ByVal TheNetConfig As NetConfig)
            MyBase.InitBase(TheParent, TheNetConfig, New DriverD9111, New DevicesD9111)
        End Sub

        Protected Overrides Sub NodeOnline(ByVal online As Boolean)
            If _netConfig.Simulating Then
                ' Nothing to do...
            End If
        End Sub

        Protected Overrides Sub PollDevices()
            ' A device is polled when monitored and either connected or when net monitoring is
            ' off. A var is polled when it is VM_CHANGED, holds an old value and has no read
            ' pending, which yields one task per stale var per pass.
            For Each devItem As Device In Devices
                If devItem.Monitor And _
                    (devItem.Connected Or _
                     (Not _netConfig.Monitor.MonitorNet)) Then
                    For Each varItem As Var In devItem.Vars
                        If (varItem.VarMon = VAR_MON.VM_CHANGED AndAlso _
                            varItem.PolledValueIsOld = True AndAlso _
                            varItem.ReadRequested = False) Then
                            Dim oMyTaskD9111 As New TaskD9111(TASK_ACTION.TA_POLL_VAR, Driver, devItem, varItem)
                            TaskAdd(oMyTaskD9111, TASK_PRIORITY.TASK_PRIORITY_NORMAL)
                        End If
                    Next
                End If
            Next

        End Sub

        Protected Overrides Sub TaskExecuted(ByVal te As CALRAVEL.Nodes.Tasks.TaskExecution)
            Dim theEx As CALRAVELException = Nothing

            Dim theTask As TaskD9111 = CType(te.Task, TaskD9111)
            Try
                If theTask.Command.Success Then
                    Tracer.Trace(t.D9111Task, Diagnostics.TraceLevel.Info, _
                        "Task executed: {0} - Result: success", theTask.Name)
                Else
                    If Not theTask.Command.Exception Is Nothing Then
                        Tracer.Trace(t.D9111Task, Diagnostics.TraceLevel.Info, _
                            "Task executed: {0} - Result: {1}", theTask.Name, theTask.Command.Exception.Message)
                        ' Only failures carrying an exception go to ProcessDefaultTaskError; a
                        ' failure without one is neither traced nor processed.
                        ProcessDefaultTaskError(te)
                    End If
                End If

            Catch ex As CALRAVELException
                theEx = ex
            Catch ex As System.Exception
                theEx = New CALRAVELException(ex)
            Finally
                ' Errors raised while tracing or processing are attached to the command, the task
                ' is removed and a wrapping CALRAVELException is thrown to the caller.
                If Not theEx Is Nothing Then
                    Tracer.Trace(t.D9111Task, Diagnostics.TraceLevel.Error, _
                        "Task executed: {0} {1}", _name, theEx.Message)
                    If Not theTask Is Nothing Then
                        theTask.Command.Exception = theEx
                        TaskRemove(te)
                    End If
                    Throw New CALRAVELException(theEx)
                End If
            End Try

        End Sub


        ''' <summary>
        ''' Sleeps between 998 and 2997 ms, then sets the var to 15 × sin(n / 60) rounded to two
        ''' decimals, where n counts calls. For example, n = 90 gives 15 × sin(1.5) ≈ 14.96.
        ''' simPenalty is 0 each time it is used.
        ''' </summary>
        Private Sub GetSimulatedDelayedAnalogValue(ByVal TheVar As Var)
            ' Simulates a delayed access
            Static cicloNum As Integer = 0
            Dim simInterval As Integer
            Dim simPenalty As Integer
            Dim penaltySim As Integer

            penaltySim = 0
            simPenalty = 0
            With Now
                ' Reseeds the generator from the current millisecond on every call.
                Randomize(.Millisecond)
            End With

            penaltySim = Int(100 * Rnd() + 1) - 2
            simInterval = Int(2000 * Rnd() + 1000) - 2
            Thread.Sleep(simInterval)
            If penaltySim > 0 Then penaltySim = 0
            If penaltySim < 0 Then penaltySim = -1

            CType(TheVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValue(CDbl(FormatNumber(Math.Sin(cicloNum / 60 + simPenalty) * 15, 2)))
            cicloNum = cicloNum + 1
            simPenalty = simPenalty + 1
        End Sub

#End Region


        Protected Overrides Sub Terminate()

        End Sub
    End Class


End Namespace
