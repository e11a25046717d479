' Runs a power meter node on the CALRAVEL node framework, wiring it to DriverPowerMeter and
' DevicesPowerMeter. PollDevices queues a poll task for each monitored variable whose value has
' aged, the driver executes those tasks, and TaskExecuted traces each result and hands failures to
' the framework's default error handling.
Option Explicit On
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Nodes
Imports Peldedor.Galvalia
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Exceptions
Imports PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices
Imports PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDrivers
Imports PowerMeterWrapperLib.PowerMeterNodes.TasksPowerMeter
Imports CALRAVEL.Nodes.Tasks

Namespace PowerMeterNodes

Public Class NodePowerMeter
    Inherits CALRAVEL.Nodes.Node

    Private _bTracing As Boolean

    Public Overrides Property Tracing() As Boolean

        Get
            Return _bTracing
        End Get
        Set(ByVal Value As Boolean)
            _bTracing = Value
        End Set
    End Property

    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Nodes, ByVal TheNetConfig As CALRAVEL.Nodes.Drivers.NetConfig)

        ' A new driver and device collection are created here, so each node has its own instances.
        Me.InitBase(TheParent, TheNetConfig, New PowerMeterDrivers.DriverPowerMeter, _
            New DevicesPowerMeter)
    End Sub

    Protected Overrides Sub NodeOnline(ByVal online As Boolean)
        If Not _netConfig.Simulating Then
            Exit Sub
        End If
    End Sub

    Protected Overrides Sub PollDevices()

        Dim devPowerMeter As Device
        For Each devPowerMeter In Devices
            ' A device is polled only when monitored and either connected or with network
            ' monitoring off, so without connection tracking a disconnected device is still
            ' polled.
            If devPowerMeter.Monitor And (devPowerMeter.Connected Or Not _netConfig.Monitor.MonitorNet) Then
                Dim theVar As Var
                For Each theVar In devPowerMeter.Vars
                    ' A var is queued only when monitored on change, its polled value is stale and
                    ' no read is pending, so a slow read is not queued twice.
                    If theVar.VarMon = VAR_MON.VM_CHANGED AndAlso _
                   theVar.PolledValueIsOld AndAlso Not theVar.ReadRequested Then

                        Dim T As New TaskPowerMeter(TASK_ACTION.TA_POLL_VAR, Driver, _
                            devPowerMeter, theVar)
                        MyBase.TaskAdd(T, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only failures that carry an exception reach ProcessDefaultTaskError; a failed command
    ''' without one is left as is. An exception raised while handling is traced, stored on the
    ''' command, the task is removed and the error is rethrown wrapped in a CALRAVELException.
    ''' </summary>
    Protected Overrides Sub TaskExecuted(ByVal te As CALRAVEL.Nodes.Tasks.TaskExecution)

        Dim err As CALRAVELException = Nothing
        ' The cast runs before the Try, so a task of another type throws straight to the caller
        ' without tracing.
        Dim t As TaskPowerMeter = CType(te.Task, TaskPowerMeter)

        Try
            If t.Command.Success Then
                NetTrace.Tracer.Trace(Global.PowerMeterWrapperLib.t.PowerMeterTask, TraceLevel.Info, _
                     "Task executed: {0} - Result: success", t.Name)
                Exit Try
            End If

            If Not t.Command.Exception Is Nothing Then

                NetTrace.Tracer.Trace(Global.PowerMeterWrapperLib.t.PowerMeterTask, TraceLevel.Info, _
                       "Task executed: {0} - Result: {1}", t.Name, t.Command.Exception.Message)

                ProcessDefaultTaskError(te)
            End If

        Catch CALRAVELEx As CALRAVELException
            err = CALRAVELEx

        Catch Ex As Exception
            err = New CALRAVELException(Ex)
        Finally
            If Not err Is Nothing Then
                NetTrace.Tracer.Trace(Global.PowerMeterWrapperLib.t.PowerMeterTask, TraceLevel.Error, _
                       "Task executed: {0} {1}", Me._name, err.Message)
                If Not t Is Nothing Then
                    t.Command.Exception = err
                    MyBase.TaskRemove(te)
                End If
                Throw New CALRAVELException(err)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Blocks for a random 998 to 2997 ms, then sets the var to 15 times the sine of i/60 rounded
    ''' to two places; i is static, so each call moves one step along the wave, e.g. i = 90 gives
    ''' about 14.96.
    ''' </summary>
    Private Sub GetSimulatedDelayedAnalogValue(ByVal TheVar As Var)
        Static i As Integer = 0
        Dim ind As Integer

        Dim SimValue1 As Integer = 0
        Dim SimValue2 As Integer = 0

        Dim ric As Integer

        Randomize(Now.Millisecond)

        ric = (CType(Int(100 * Rnd() + 1), Single) - 2)
        SimValue1 = ric

        SimValue2 = CType(Int(2000 * Rnd() + 1000), Single) - 2
        Threading.Thread.Sleep(SimValue2)

        If SimValue1 > 0 Then
            SimValue1 = 0
        End If
        If SimValue1 < 0 Then
            SimValue1 = -1
        End If
        CType(TheVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValue(CType(FormatNumber(Math.Sin(i / 60 + ind) * 15, 2), Double))
        i += 1
        ind = ind + 1


    End Sub

    Protected Overrides Sub Terminate()
    End Sub


End Class
End Namespace
