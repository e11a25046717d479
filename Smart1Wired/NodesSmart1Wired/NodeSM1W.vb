' Runs an SM1W node by wiring a DriverSM1W and a DevicesSM1W collection into the base node.
' PollDevices queues one TaskSM1W per variable whose polled value is stale, at normal priority.
' TaskExecuted traces each finished task and passes failed ones with an exception to the default
' error handling. Errors raised while handling a result are stored on the task's command, and the
' task is removed before the error is rethrown.
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Vars.Exceptions
Imports CALRAVEL.Nodes.Vars.Internal
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Devices.Internal
Imports Smart1Wired.NodesSmart1Wired.DriversSM1W
Imports Smart1Wired.NodesSmart1Wired.TasksSmart1Wired
Imports CALRAVEL.Exceptions
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.NetTrace


Namespace NodesSmart1Wired
Public Class NodeSM1W
	Inherits CALRAVEL.Nodes.Node

#Region "Proprietà"
    Private _bTracing As Boolean

    Public Overrides Property Tracing() As Boolean
        Set(ByVal Value As Boolean)
            _bTracing = Value
        End Set
        Get
            Return _bTracing
        End Get
    End Property
#End Region

#Region "Gestione Eventi"

    Protected Overrides Sub NodeOnline(ByVal online As Boolean)
        If Me._netConfig.Simulating Then
            'Impostazioni di simulazione
        End If
	End Sub

	Protected Overrides Sub PollDevices()
		For Each oDev As Device In me.Devices
			With oDev
				' A device is polled only when it is monitored and either connected or MonitorNet
				' is off, so with MonitorNet off a disconnected device is still polled.
				If .Monitor And (.Connected Or Not _netConfig.Monitor.MonitorNet) Then
					For Each oVar As Var In oDev.Vars
						With oVar
							If .VarMon = CALRAVEL.Nodes.Vars.VAR_MON.VM_CHANGED Then
								' Only variables that are monitored on change, have an old polled
								' value and have no read requested get a task.
								If .PolledValueIsOld AndAlso Not .ReadRequested Then
									Dim oTask As TaskSM1W
									' The datalogger poll action is chosen only when the address
									' supports a datalogger and that datalogger is enabled;
									' otherwise a plain poll is queued.
									If .Address.VarConfig.DataloggerSupported AndAlso .Datalogger.Enabled Then
										oTask = New TaskSM1W(Tasks.TASK_ACTION.TA_POLL_VAR_DL, Me.Driver, oDev, oVar)
									Else
										oTask = New TaskSM1W(Tasks.TASK_ACTION.TA_POLL_VAR, Me.Driver, oDev, oVar)
									End If
									Me.TaskAdd(oTask, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)
								End If
							End If
						End With
					Next
				End If
			End With
		Next
	End Sub
#End Region


	Protected Overrides Sub TaskExecuted(ByVal te As Tasks.TaskExecution)
		Dim _errex As CALRAVELException = Nothing
		Dim oTask As TaskSM1W = CType(te.Task, TaskSM1W)
		Try
			If oTask.Command.Success Then
				Tracer.Trace(t.SM1WTaskEx, TraceLevel.Verbose, "Task executed: {0} - Result: success", oTask.Name)
			Else
				If oTask.Command.Exception IsNot Nothing Then
					Tracer.Trace(t.SM1WTaskEx, TraceLevel.Verbose, "Task executed: {0} - Result: {1}", oTask.Name, oTask.Command.Exception.Message)
					ProcessDefaultTaskError(te)
				End If
			End If
		Catch ex1 As CALRAVELException
			_errex = ex1
		Catch ex As Exception
			_errex = New CALRAVELException(ex)
		Finally
			' Any exception raised while reporting, including one from ProcessDefaultTaskError, is
			' set on the command and the task is removed. The error is then rethrown wrapped in a
			' new CALRAVELException.
			If _errex IsNot Nothing Then
				Tracer.Trace(t.SM1WTaskEx, TraceLevel.Error, "Task executed: {0} {1}", _name, _errex.Message)
				If oTask IsNot Nothing Then
					oTask.Command.Exception = _errex
					TaskRemove(te)
				End If
				Throw New CALRAVELException(_errex)
			End If
		End Try
	End Sub

	Private Sub GetSimulatedDelayedAnalogValue(ByVal TheVar As CALRAVEL.Nodes.Vars.Var)
		'Simula un ritardo.
		Static iTC2 As Integer = 0

		Dim iTotal As Integer
		Dim lTime As Integer
		Dim iLoopNo As Integer
		Dim dblVal As Double

		iLoopNo = 0
		iTotal = 0
		Randomize(CType(Now.Millisecond, Double))
		iTotal = CType(Int(100 * Rnd() + 1) - 2S, Integer)
		' Rnd is in [0,1), so Int gives 1000 to 2999 and the sleep lasts 998 to 2997 ms.
		lTime = CType(Int(2000 * Rnd() + 1000) - 2S, Integer)
		System.Threading.Thread.Sleep(lTime)
		If iTotal > 0 Then iTotal = 0
		If iTotal < 0 Then iTotal = -1
		' iLoopNo is always 0 here, so the value depends only on the static iTC2: with iTC2 = 30
		' it is 15·sin(0.5) ≈ 7.19, rounded to two decimals.
		dblVal = FormatNumber(Math.Sin(iTC2 / 60 + iLoopNo) * 15, 2)
		CType(TheVar, iVarToDriver).SetVarValue(dblVal)
		iTC2 = iTC2 + 1
		iLoopNo = iLoopNo + 1

	End Sub

	Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Nodes, ByVal TheNetConfig As CALRAVEL.Nodes.Drivers.NetConfig)
		MyBase.InitBase(TheParent, TheNetConfig, New DriverSM1W, New DevicesSM1W.DevicesSM1W)

	End Sub

	Protected Overrides Sub Terminate()
		'Nessuna operazione
	End Sub

End Class
End Namespace
