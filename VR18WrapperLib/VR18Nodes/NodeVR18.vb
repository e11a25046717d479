' Runs one VR18 node on the node framework. Init gives the base node a new DriverVR18 and a new
' DevicesVR18 collection. PollDevices queues a TaskVR18 poll for each variable that needs
' refreshing, and TaskExecuted traces each finished task and sends failures to the base class's
' standard error handling. If handling a result itself throws, the exception is stored on the
' task's command, the task is removed and a wrapped CALRAVELException is rethrown.
Imports Peldedor.Galvalia
Imports Peldedor.Galvalia.NetTrace

Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.BtCwSdad

Imports VR18WrapperLib.VR18Nodes.TasksVR18
Imports VR18WrapperLib.VR18Nodes.VR18Devices
Imports VR18WrapperLib.VR18Nodes.VR18Drivers

Namespace VR18Nodes
    ''' <summary>
    ''' Implements VR18 node.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NodeVR18
        Inherits Node

#Region "Fields"

        Private _bTracing As Boolean

#End Region 'Fields

        ''' <summary>
        ''' Abilita o disabilita il tracing a runtime.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Property Tracing() As Boolean
            Get
                Return _bTracing
            End Get
            Set(ByVal Value As Boolean)
                _bTracing = Value
            End Set
        End Property


#Region "Initialization"

        ''' <summary>
        ''' Inizializza la classe.
        ''' </summary>
        ''' <param name="TheParent"></param>
        ''' <param name="TheNetConfig"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Init(ByVal TheParent As Nodes, _
                        ByVal TheNetConfig As NetConfig)

            MyBase.InitBase(TheParent, TheNetConfig, _
                            New DriverVR18(), _
                            New DevicesVR18())
        End Sub
#End Region ' Initialization


        Protected Overrides Sub NodeOnline(ByVal online As Boolean)
            If (Not _netConfig.Simulating) Then

            End If
        End Sub

        ''' <summary>
        ''' Esegue un poll dei devices appartenenti al nodo
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub PollDevices()
            ' A device is polled only if Monitor is set and it is either connected or network
            ' monitoring is off. Within it, a task is queued only for VM_CHANGED variables whose
            ' polled value is old and that have no read pending, so a variable waiting for a read
            ' is not queued twice.
            For Each tDevice As Device In Devices
                ' Se il device è monitorizzabile e ( contiene almeno una variabile monitorizzabile )
                If (tDevice.Monitor) And (tDevice.Connected Or Not _netConfig.Monitor.MonitorNet) Then
                    For Each var As Var In tDevice.Vars
                        If (var.VarMon = VAR_MON.VM_CHANGED) Then
                            If (var.PolledValueIsOld AndAlso Not var.ReadRequested) Then
                                Dim taskToAdd As New TaskVR18(TASK_ACTION.TA_POLL_VAR, _
                                                                   Driver, _
                                                                   tDevice, _
                                                                   var)
                                Me.TaskAdd(taskToAdd, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)
                            End If
                        End If
                    Next
                End If
            Next
        End Sub


        ''' <summary>
        ''' Gestisce l'evento di ricezione dell'esecuzione di un task.
        ''' </summary>
        ''' <param name="te"></param>
        ''' <remarks>En</remarks>
        Protected Overrides Sub TaskExecuted(ByVal te As TaskExecution)

            Dim cwsEx As CALRAVEL.Exceptions.CALRAVELException = Nothing

            ' This cast is outside the Try, so a task of another type raises InvalidCastException
            ' without being wrapped.
            Dim task As TaskVR18 = CType(te.Task, TaskVR18)

            Try

                ' A failed command that has no exception attached is neither traced nor passed to
                ' error handling.
                If task.Command.Success Then
                    Tracer.Trace(t.VR18Task, TraceLevel.Info, "Task executed: {0} - Result: success", task.Name())
                ElseIf (task.Command.Exception IsNot Nothing) Then
                    Tracer.Trace(t.VR18Task, TraceLevel.Info, "Task executed: {0} - Result: {1}", task.Name(), task.Command.Exception.Message)

                    ' Gestisce l'errore in modo standardizzato.
                    Me.ProcessDefaultTaskError(te)
                End If

            Catch cwsEx2 As CALRAVEL.Exceptions.CALRAVELException
                cwsEx = cwsEx2

            Catch ex As Exception
                cwsEx = New CALRAVEL.Exceptions.CALRAVELException(ex)

            Finally
                ' This block runs only when tracing or ProcessDefaultTaskError threw, and it
                ' stores the error on the command and removes the task before rethrowing.
                If (cwsEx IsNot Nothing) Then
                    Tracer.Trace(t.VR18Task, TraceLevel.Error, "Task executed: {0} {1}", _name, cwsEx.Message)

                    If (task IsNot Nothing) Then
                        task.Command.Exception = cwsEx
                        Me.TaskRemove(te)
                    End If

                    Throw New CALRAVEL.Exceptions.CALRAVELException(cwsEx)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Sleeps a random 998 to 2997 ms, then sets the variable to 15 times the sine of
        ''' iCount/60, rounded to two decimals. iCount is Static and so grows across calls, while
        ''' random2 starts at 0 on every call. For example, when iCount is 30 the value is 15 ×
        ''' sin(0.5), about 7.19.
        ''' </summary>
        Private Sub GetSimulatedDelayedAnalogValue(ByVal TheVar As Var)
            ' Simula di leggere un valore analogico dovuto a un tempo di conversione.

            Static iCount As Integer

            Dim random1 As Integer = 0
            Dim random2 As Integer = 0
            Dim RandomNumber As Integer

            Call Randomize(Now.Millisecond)
            random1 = CInt(Int(100 * Rnd() + 1) - 2)
            RandomNumber = CInt(Int(2000 * Rnd() + 1000) - 2)

            ' Simula il tempo di attesa in ms.
            System.Threading.Thread.Sleep(RandomNumber)

            If (random1 > 0) Then
                random1 = 0
            End If

            If random1 < 0 Then
                random1 = -1
            End If

            ' Aggiorna il valore della variabile ------------------------------------
            CType(TheVar, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValue(CDbl(FormatNumber(Math.Sin((iCount / 60) + random2) * 15, 2)))
            iCount += 1
            random2 += 1
        End Sub

        Protected Overrides Sub Terminate()
        End Sub
    End Class
End Namespace
