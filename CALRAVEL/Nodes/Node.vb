' Runs a per-node background loop that keeps a device connection alive, polls devices on timers
' and executes queued tasks one at a time through a driver. InitBase wires the parent, config,
' driver, devices and optional simulator, then starts the worker thread. Each pass of the thread
' loop checks Online and the polling timers, then calls MainWork. MainWork first advances the
' connection state machine in MainWork_CheckConnection, then starts the head task asynchronously
' or finishes the one already running. Errors set _socketError, which moves the node into a timed
' wait before it reconnects, and RequestComm keeps a counter of outstanding requests that gates
' the communication timer. Dispose takes the node offline, stops the thread, disconnects, and
' releases the driver and devices.
Option Strict On
Option Explicit On
Imports System.Threading

Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Simulate
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Galvalia.Config
Imports Peldedor.Calcara.Threading.Timers
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports CALRAVEL.Globals


Namespace Nodes
Public MustInherit Class Node
    Implements System.IDisposable


    ''' <summary>
    ''' Signature of the callback exposed through MonitorDevicesChanged; InitBaseWork binds it to
    ''' MonitorDevicesChanged_proc so friend code can force a faster device poll.
    ''' </summary>
    Friend Delegate Sub d_MonitorDevicesChanged()

    Private _d_MonitorDevicesChanged As d_MonitorDevicesChanged

    ''' <summary>
    ''' Seconds the driver has to report connected after Connect; multiplied by 1000 for SetEx, so 3
    ''' gives a 3000 ms wait.
    ''' </summary>
    Const CNN_TIMEOUT_INTERVAL As Long = 3
    ''' <summary>
    ''' Device poll period in seconds that MonitorDevicesChanged_proc imposes; 1 becomes a 1000 ms
    ''' timer in SetPollingTimers.
    ''' </summary>
    Const CYCLE_SECS As Long = 1

    ''' <summary>
    ''' Connection state; only MainWork_CheckConnection, MainWork_CheckConnectionIdle, Disconnect
    ''' and ProcessSocketErrorEx assign it, and the thread loop reads it to decide whether polling
    ''' may run.
    ''' </summary>
    Private _CnnStatus As CNN_STAT
    'FIRE WHEN A CHANGE SOCKET ERROR OR DEVICE ONLINE/OFFLINE OCCUR
    Private _tmrComm As TimerTimeout
    'TICKS AFTER WORKS
    Private _pollingNetSecs As Double
    ''' <summary>
    ''' Starts at Double.MaxValue and is only lowered, to CYCLE_SECS, by MonitorDevicesChanged_proc.
    ''' </summary>
    Private _pollingDevicesSecs As Double = Double.MaxValue
    ''' <summary>
    ''' Its timeout restarts the timer and clears _netPolled.
    ''' </summary>
    Private _tmrPollingNet As TimerTimeout
    ''' <summary>
    ''' Its timeout clears _devicesPolled and triggers MainWork_CheckPolling, which calls
    ''' PollDevices.
    ''' </summary>
    Private _tmrPollingDevices As TimerTimeout
    'TICKS NET/DEVICEs POLL
    Private _tmrWaitConnection As TimerTimeout
    'IDLE TICKS - WAIT CONNECTION
    Private _tmrWaitIdle As TimerTimeout

    'ONLINE VARIABLES
    Private _netPolled As Boolean
    ''' <summary>
    ''' Cleared when the device timer elapses and set just before PollDevices, so PollDevices runs
    ''' at most once per period.
    ''' </summary>
    Private _devicesPolled As Boolean
    Private _rebooting As Boolean
    ''' <summary>
    ''' Set by MainWork's catch blocks; the next MainWork_CheckConnection sees it and hands off to
    ''' ProcessSocketErrorEx, which clears it.
    ''' </summary>
    Private _socketError As Boolean
    Private _netWorking As Boolean
    ''' <summary>
    ''' Result of the last driver Connect; cleared only when DisconnectDriverIfNecessary actually
    ''' disconnects the driver.
    ''' </summary>
    Private _driverConnected As Boolean
    ''' <summary>
    ''' True from the moment a task is started until it is finished, removed or cancelled by a
    ''' socket error.
    ''' </summary>
    Private _driverBusy As Boolean
    ''' <summary>
    ''' Declared WithEvents so its DoWork event runs _mainContinuusThread_DoWork on the worker
    ''' thread.
    ''' </summary>
    Private WithEvents _mainContinuusThread As ContinuusThread
    Private _taskQueue As Tasks.TaskQueue
    ''' <summary>
    ''' The single task now in progress; Nothing means MainWork may start the next queued task.
    ''' </summary>
    Private _currentTaskExecution As Tasks.TaskExecution = Nothing

    'PARAMETERS RECEIVED FROM CONSTRUCTOR
    Protected _netConfig As NetConfig
    ''' <summary>
    ''' Set at the end of Dispose(Boolean), so later Dispose calls do nothing.
    ''' </summary>
    Private _disposed As Boolean = False
    Private _disposeRequested As Boolean = False
    Protected _name As String
    ''' <summary>
    ''' Receives the OnInfo and OnInfoError notifications raised from the worker thread.
    ''' </summary>
    Protected _parent As Nodes


    Private _address As String
    Private _driver As Drivers.Driver
    Private _devices As Devices.Devices
    Private _vars As Vars.Vars
    'IF ONLINE THEN MONITOR DEVICES
    Private _online As Boolean
    Private _settings As XMLSettings
    Private _simulator As Simulator
    ''' <summary>
    ''' Reader/writer lock that guards the Online setter and MonitorDevicesChanged_proc's change to
    ''' the poll interval.
    ''' </summary>
    Private _oLock As New OneManyResourceLock

    ''' <summary>
    ''' Called by MainWork once the current task reports Executed, before linked tasks are pulled
    ''' and the task is removed and disposed.
    ''' </summary>
    Protected MustOverride Sub TaskExecuted(ByVal te As Tasks.TaskExecution)
    'THE TRUE  WORKS
    Protected MustOverride Sub PollDevices()
    Public MustOverride Property Tracing As Boolean
    ''' <summary>
    ''' Invoked on every Online assignment, including ones that leave the value unchanged.
    ''' </summary>
    Protected MustOverride Sub NodeOnline(ByVal online As Boolean)
    Public MustOverride Sub Init(ByVal TheParent As Nodes, _
        ByVal TheNetConfig As NetConfig)

    ''' <summary>
    ''' Called by Dispose after TerminateWork, inside a try block whose exceptions are swallowed.
    ''' </summary>
    Protected MustOverride Sub Terminate()

    ''' <summary>
    ''' Hands out the delegate created in InitBaseWork; it is Nothing until InitBase has run.
    ''' </summary>
    Friend ReadOnly Property MonitorDevicesChanged As d_MonitorDevicesChanged
        Get
            Return _d_MonitorDevicesChanged
        End Get
    End Property

#Region "Private Methods"
    ''' <summary>
    ''' Forwards to the worker thread, which exists only after InitBaseWork has run.
    ''' </summary>
    Public WriteOnly Property Priority As ThreadPriority
        Set(ByVal value As ThreadPriority)
            _mainContinuusThread.Priority = value
        End Set
    End Property

    Public ReadOnly Property Status As CNN_STAT
        Get
            Return _CnnStatus
        End Get
    End Property


    ''' <summary>
    ''' Worker loop: it reacts to Online changes, restarts the polling timers when they elapse, and
    ''' calls MainWork only when the comm timer has elapsed; otherwise it runs the idle check.
    ''' </summary>
    Private Sub _mainContinuusThread_DoWork(ByVal CancelThread As System.Threading.ManualResetEvent) Handles _mainContinuusThread.DoWork
        Dim wasOnline As Boolean = False
        Tracer.Trace(t.CoreMainThread, TraceLevel.Info, _name & _
            "Start MainContinuusThread")
        Try
            SetPollingTimers()
            Do
                ' A zero timeout tests the cancel signal without blocking, so cancellation is seen
                ' on the next 10 ms pass.
                If CancelThread.WaitOne(0, False) Then Exit Do
                ' An Online change re-arms the polling timers, because SetPollingTimers enables
                ' them only while _online is true.
                If wasOnline <> _online Then
                    SetPollingTimers()
                    wasOnline = _online
                End If
                If _online Then
                    'IMPORTANT DO NOT CALL ANYOTHER MainWork CODE IF CONNECTION FAILED
                    'THAT MUST NORMALLY ENDS SINCE SOME CODES TO EXECTE WILL KEEP ADDING TASKS (DEADLOCK OR HEAP OVERLOAD)
                    If (_CnnStatus <> CNN_STAT.CNN_STAT_WAIT_AFTER_SOCKET_ERROR) AndAlso _
                        (_CnnStatus <> CNN_STAT.CNN_STAT_CONNECTING_TO_DEVICE) Then
                        ' Skipped while waiting after a socket error or while connecting, so
                        ' polling cannot add tasks during reconnection.
                        If _tmrPollingNet.Timeout Then
                            _tmrPollingNet.Start()
                            _netPolled = False
                        End If
                        If _tmrPollingDevices.Timeout Then
                            _tmrPollingDevices.Start()
                            _devicesPolled = False
                            MainWork_CheckPolling()
                            ' Polling may have queued tasks; this extra request keeps the comm
                            ' timer running until they are handled.
                            If _taskQueue.Count > 0 Then
                                RequestComm(True)
                            End If
                        End If
                    End If
                    ' One outstanding request is consumed before MainWork, and MainWork usually
                    ' adds a new one, so the loop keeps stepping while work remains.
                    If _tmrComm.Timeout Then
                        RequestComm(False)
                        MainWork()
                    Else
                        ' No pending comm request, so the idle-disconnect logic runs instead.
                        MainWork_CheckConnectionIdle()
                    End If
                Else
                    ' Offline with a live connection state: tear it down first; once the state is
                    ' NONE, any queued tasks are aborted.
                    If _CnnStatus <> CNN_STAT.CNN_STAT_NONE Then
                        Disconnect()
                    Else
                        If _taskQueue.Count > 0 Then
                            TasksAbort(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
                        End If
                    End If
                End If
                ' Caps the loop at about one pass per 10 ms.
                Thread.Sleep(10)
            Loop
        Catch ex As CALRAVELException
            ' Any exception ends the loop and the thread; only a trace records it.
            Tracer.Trace(t.CoreMainThread, TraceLevel.Error, _name & _
                " MainContinuusThread: " & ex.Message)
        Catch ex As Exception
            Tracer.Trace(t.CoreMainThread, TraceLevel.Error, _name & _
                " MainContinuusThread: " & ex.Message)
        End Try
        Tracer.Trace(t.CoreMainThread, TraceLevel.Warning, _name & " End MainContinuusThread")
    End Sub


    ''' <summary>
    ''' One step of work. It returns early unless the connection is usable, then either starts the
    ''' head task or, when the running task reports Executed, finishes it. Any exception is treated
    ''' as a socket error.
    ''' </summary>
    Private Sub MainWork()

        Try
            ' A false result means the state machine is still connecting, waiting or recovering,
            ' so no task is touched on this pass.
            If Not MainWork_CheckConnection() Then Exit Try
            If _currentTaskExecution Is Nothing Then
                If _taskQueue.Count > 0 Then
                    If (((_CnnStatus <> CNN_STAT.CNN_STAT_CONNECTED) And (_CnnStatus <> CNN_STAT.CNN_STAT_CONNECTED_WAIT_FOR_IDLE))) Then
                        System.Diagnostics.Debugger.Break()
                    End If

                    ' The head stays in the queue while it runs; it is removed only after
                    ' completion, so TaskAbort and AbortTasks can still reach it.
                    _currentTaskExecution = _taskQueue.Item(0)
                    Dim t As Tasks.Task = _currentTaskExecution.Task
                    _driverBusy = True
                    ' Runs asynchronously and returns at once; completion is detected on a later
                    ' pass through Executed.
                    _currentTaskExecution.Task.RunAsync()
                    RequestComm(True)
                    Exit Try
                End If
            Else
                If _currentTaskExecution.Task.Executed Then
                    Dim TheTask As Tasks.Task = _currentTaskExecution.Task
                    TaskExecuted(_currentTaskExecution)
                    ' Done before removal; PullLinkedTasks skips the finished task by comparing
                    ' IDs.
                    Me.PullLinkedTasks(TheTask)
                    SyncLock _taskQueue
                        If _taskQueue.Contains(_currentTaskExecution) Then
                            _taskQueue.Remove(_currentTaskExecution)
                        End If
                    End SyncLock
                    ' TaskExecuted or PullLinkedTasks could have led to TasksAbort clearing the
                    ' field, so it is tested again before disposal.
                    If Not _currentTaskExecution Is Nothing Then
                        _currentTaskExecution.Dispose()
                        _currentTaskExecution = Nothing
                    End If
                    _driverBusy = False
                End If
                RequestComm(True)
            End If
        Catch ex As CALRAVELException
            ' Every exception, whether or not it is a CALRAVELException, marks a socket error and
            ' is reported to the parent wrapped in InfoErrorEventArgs.
            _socketError = True
            Tracer.Trace(t.CoreMainThread, TraceLevel.Error, _name & " MainWork: " & ex.Message)
            _parent.OnInfoError.Invoke(Me, New InfoErrorEventArgs(ex))
        Catch ex As Exception
            _socketError = True
            Tracer.Trace(t.CoreMainThread, TraceLevel.Error, _name & " MainWork: " & ex.Message)
            _parent.OnInfoError.Invoke(Me, New InfoErrorEventArgs(ex))
        Finally
            ' Ensures a comm tick follows, so the next MainWork_CheckConnection pass reaches
            ' ProcessSocketErrorEx.
            If _socketError Then
                RequestComm(True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The net branch only marks the net as polled; only the device branch does work, by calling
    ''' PollDevices once per period. Always returns True.
    ''' </summary>
    Private Function MainWork_CheckPolling() As Boolean
        If _netConfig.Monitor.MonitorNet Then
            If Not _netPolled Then
                _netPolled = True
            End If
        End If
        If Not _devicesPolled Then
            _devicesPolled = True
            PollDevices()
        End If
        Return True
    End Function

    Private Sub MountDevices(ByVal DevsOnNet As ArrayList)
    End Sub

    ''' <summary>
    ''' Reads a queue entry by position under the queue lock, so it cannot race with TaskAdd or
    ''' TaskRemove.
    ''' </summary>
    Protected Function TaskExecution(ByVal index As Integer) As Tasks.TaskExecution
        SyncLock _taskQueue
            Return _taskQueue.Item(index)
        End SyncLock
    End Function


    ''' <summary>
    ''' Wraps the task in a TaskExecution and enqueues it under the queue lock; the caller gets the
    ''' AsyncResult to await completion while the worker thread runs it later.
    ''' </summary>
    Protected Friend Function TaskAdd(ByVal task As Tasks.Task, _
        ByVal priority As TASK_PRIORITY) As TaskAsyncResult
        Dim te As Tasks.TaskExecution
        SyncLock _taskQueue
            te = New Tasks.TaskExecution(task, priority, 0, True)
            _taskQueue.Enqueue(te)
            Tracer.Trace(t.CoreTask, TraceLevel.Info, _name & " Add Task " & _
                "(TOTAL {0}) {1}", _taskQueue.Count, task.Name)
            Return te.AsyncResult
        End SyncLock
    End Function

    ''' <summary>
    ''' Removes under the queue lock; callers such as ProcessSocketErrorEx use it to drop the
    ''' current execution.
    ''' </summary>
    Protected Sub TaskRemove(ByVal te As Tasks.TaskExecution)
        SyncLock _taskQueue
            _taskQueue.Remove(te)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Aborts every queued task; the empty address is passed on to AbortTasks.
    ''' </summary>
    Private Sub TasksAbort(ByVal e As CALRAVEL_ERR)
        TasksAbort(e, String.Empty)
    End Sub

    ''' <summary>
    ''' Cancels the running task with the error and disposes it, then has the queue abort its tasks
    ''' with the code and device address. Failures are traced and not rethrown.
    ''' </summary>
    Private Sub TasksAbort(ByVal e As CALRAVEL_ERR, ByVal DeviceAddress As String)
        Dim ex As New CALRAVELException(e)
        Tracer.Trace(t.CoreTask, TraceLevel.Info, _name & " AbortAllTasks with error: {0} ", ex.Message)
        Try
            If Not _currentTaskExecution Is Nothing Then
                _currentTaskExecution.Task.Cancel(ex)
                _currentTaskExecution.Dispose()
                _currentTaskExecution = Nothing
            End If
            _taskQueue.AbortTasks(e, DeviceAddress)
        Catch ex1 As Exception
            Tracer.Trace(t.CoreTask, TraceLevel.Error, _name & " AbortAllTasks error: {0} ", ex1.Message)
        End Try
    End Sub

    'CHECKS TASK IN QUEUE FOR LINKED TASKS THAT MIGHT BE ABLE TO REQUEST DATA FROM DEVICE
    'WITHOUT ASKING DEVICE AGAIN
    Private Sub PullLinkedTasks(ByVal task As Tasks.Task)
        ' Once a task finishes, every other pending task on the same Device object whose read the
        ' device reports as linked is told to start its linked read from the finished task.
        Try
            Dim i As Integer
            Dim ntask As Tasks.Task



            ' Held for the whole scan so the indexes stay valid while TaskAdd or TaskRemove run on
            ' other threads.
            SyncLock _taskQueue

                For i = 0 To _taskQueue.Count - 1
                    ntask = _taskQueue.Item(i).Task
                    'IS STILL PENDING    
                    If Not ntask.Executed Then
                        'I;M NOT TALKING TO MYSELF
                        If ntask.ID.ToString <> task.ID.ToString Then
                            'ON THE SAME DEVICE
                            If ntask.Command.Device Is task.Command.Device Then
                                'AND IT'S A READ THAT CAN BY LINKED TO A  PREVIOUS EXECUTED READ COMMAND
                                If ntask.Command.Device.ReadTasksAreLinked(task, ntask) Then
                                    'THEN HAVE THE TASK START THE LINKED REQUEST (DOESN'T EXECUTE IT, IT JUST START THE LINKED READ
                                    ntask.ReadLinkedResult(task)
                                End If
                            End If
                        End If
                    End If

                Next
            End SyncLock

        Catch ex As Exception
            Tracer.Trace(t.CoreTask, TraceLevel.Error, _name & " PullLinkedTasks: " & ex.Message)
        End Try
    End Sub

    'RESET ALL THE POLLING TIMERS
    Private Sub SetPollingTimers()
        ' Any failing step continues with the next one, so RequestComm still runs even if a timer
        ' call fails.
        On Error Resume Next
        _netPolled = False
        _devicesPolled = False
        ' The net timer runs only when net monitoring is configured and the node is online;
        ' seconds are converted to milliseconds.
        _tmrPollingNet.SetEx(_netConfig.Monitor.PollingNetSecs * 1000, _netConfig.Monitor.MonitorNet And _online)
        _tmrPollingDevices.SetEx(_pollingDevicesSecs * 1000, _online)
        RequestComm(True)
    End Sub


    ''' <summary>
    ''' Runs under the write lock so the interval change and timer reset cannot interleave with an
    ''' Online change; clearing _devicesPolled makes the next device timeout poll.
    ''' </summary>
    Private Sub MonitorDevicesChanged_proc()
        Using _oLock.WaitToWrite()
            'SET MINIMUM INTERVAL
            _pollingDevicesSecs = CYCLE_SECS
            SetPollingTimers()
            _devicesPolled = False
        End Using
    End Sub
#Region "Driver Connecting/Disconnecting/Reconnecting"
    'REQUEST TO CHANGE THE _CnnStatus FOR A DEFINED CURRENT OR NEXT DEVICE
    Private Function MainWork_CheckConnection() As Boolean

        'WAIT & IDLE ENUMERATIONS

        If _socketError Then
            ' A socket error overrides the current state: ProcessSocketErrorEx moves to
            ' WAIT_AFTER_SOCKET_ERROR and MainWork does nothing more on this pass.
            ProcessSocketErrorEx()
            Return False
        End If

        ' Returns True only when tasks may run: CONNECTED, a WAIT_FOR_IDLE cancelled back to
        ' CONNECTED, a connect just confirmed, or the recovering states after aborting tasks.
        Select Case _CnnStatus
            Case CNN_STAT.CNN_STAT_CONNECTED

                Return True

            ' Work arrived while the idle timer ran; stopping it and returning to CONNECTED keeps
            ' the link open.
            Case CNN_STAT.CNN_STAT_CONNECTED_WAIT_FOR_IDLE
                'START WAITING FOR IDLE...
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " STILL CONNECTED")
                _tmrWaitIdle.Enabled = False
                _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED
                Return True

            ' The driver was dropped for idleness; going back to NONE makes the next pass
            ' reconnect.
            Case CNN_STAT.CNN_STAT_CONNECTED_IDLE
                'REACHED IDLE JUST RESET CONNECTION AS IF IT'S STARTING...
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " RECONNECTING AFTER IDLE")
                _CnnStatus = CNN_STAT.CNN_STAT_NONE
                _netWorking = True
                RequestComm(True)
                Return False

            ' Connect throws when the driver refuses, which reaches MainWork's catch and so the
            ' socket-error wait; otherwise the 3 s connection timer starts.
            Case CNN_STAT.CNN_STAT_NONE
                'IT'S DISCONNECTED, TRY TO CONNECT
                _CnnStatus = CNN_STAT.CNN_STAT_CONNECTING_TO_DEVICE
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " CONNECTING TO DEVICE")
                Connect()
                'START WAITING FOR IDLE...
                _tmrWaitConnection.SetEx(CNN_TIMEOUT_INTERVAL * 1000, True)
                'ASK NEXT TICK
                RequestComm(True)
                'RETURN TRUE = CONNECTED
                Return False

            ' Finishes the connect when the driver reports connected; after CNN_TIMEOUT_INTERVAL
            ' seconds without it, the node disconnects and waits IdleAfterErrorSecs before
            ' retrying.
            Case CNN_STAT.CNN_STAT_CONNECTING_TO_DEVICE
                'CHECK IF TIMEDOUT
                If _driverConnected Then
                    Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " SOCKET CONNECTED")
                    _parent.OnInfo.Invoke(Me, New InfoNodeEventArgs(_name & " CONNECTED"))
                    _tmrWaitConnection.Enabled = False
                    'ASK NEXT TICK
                    RequestComm(True)
                    _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED
                    _netWorking = True
                    Return True
                ElseIf _tmrWaitConnection.Timeout Then
                    Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " TIMEOUT ON CONNECTION - DISCONNECT!", "WAIT_AFTER_CONNECTION_FAIL")

                    ' Disconnect sets the state to NONE and aborts tasks; the state is then
                    ' overwritten with WAIT_AFTER_CONNECTION_FAIL below.
                    Disconnect()
                    'NOW WAIT BEFORE TRYING to RECONNECT
                    _tmrWaitConnection.SetEx(_netConfig.Idle.IdleAfterErrorSecs * 1000, True)
                    ' Delays the comm timer by the same interval, so MainWork is not called again
                    ' before the retry wait ends.
                    _tmrComm.SetEx(_netConfig.Idle.IdleAfterErrorSecs * 1000, True)
                    'SET WAIT AFTER ERROR CONNECTION
                    _CnnStatus = CNN_STAT.CNN_STAT_WAIT_AFTER_CONNECTION_FAIL
                    _netWorking = True
                    Return False
                End If
                'ASK NEXT TIME...
                RequestComm(True)
                'RETURN FALSE = WAIT CONNECTION
                Return False

            ' After IdleAfterErrorSecs have passed, the driver is released if the config allows it
            ' and the state returns to NONE for a fresh connect.
            Case CNN_STAT.CNN_STAT_WAIT_AFTER_SOCKET_ERROR

                If _tmrWaitConnection.Timeout Then
                    Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " WAIT AFTER SOCKET ERROR TIMEOUT - RESTART")
                    DisconnectDriverIfNecessary()
                    _CnnStatus = CNN_STAT.CNN_STAT_NONE
                    _netWorking = True
                    RequestComm(True)
                    Return False
                End If

                'ASK NEXT TIME...
                RequestComm(True)
                'RETURN FALSE = WAIT CONNECTION
                Return False

            ' Tasks queued during the wait are aborted on every pass, so callers get a disconnect
            ' error instead of waiting.
            Case CNN_STAT.CNN_STAT_WAIT_AFTER_CONNECTION_FAIL
                'ABORT TASKS WITH A DISCONNECTION ERROR
                TasksAbort(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)

                If _tmrWaitConnection.Timeout Then
                    Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " WAIT CONNECTION FAILED TIMEOUT  - RESTART")
                    RequestComm(True)
                    _CnnStatus = CNN_STAT.CNN_STAT_NONE
                    _netWorking = True
                    Return False
                End If

                'ASK NEXT TIME...
                RequestComm(True)
                'RETURN FALSE = WAIT CONNECTION
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " WAIT AFTER CONNECTION FAILED...")
                Return False


            ' Both recovering states abort pending tasks and then fall through to Return True.
            Case CNN_STAT.CNN_STAT_RECOVERING
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " RECOVERING CONNECTION...")
                TasksAbort(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
            Case CNN_STAT.CNN_STAT_WAIT_AFTER_RECOVER
                TasksAbort(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Idle handling: an empty queue while CONNECTED arms a timer of IdleSecs, for example 30 s as
    ''' 30000 ms; if Idle.Allowed, its expiry disconnects the driver and sets CONNECTED_IDLE.
    ''' </summary>
    Private Function MainWork_CheckConnectionIdle() As Boolean

        ' Queued work or being offline cancels any idle countdown.
        If _taskQueue.Count > 0 Or (Not _online) Then
            _tmrWaitIdle.Enabled = False
            Return False
        End If

        If _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED_IDLE Then
            Return True
        End If


        Dim startWaiting As Boolean = (_CnnStatus = CNN_STAT.CNN_STAT_CONNECTED)

        If _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED_WAIT_FOR_IDLE Then
            If Not _netConfig.Idle.Allowed Then Return False
            If _tmrWaitIdle.Timeout Then
                'REACHED IDLE JUST RESET CONNECTION AS IF IT'S STARTING...
                Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " CONNECTED IDLE - DISCONNECT DRIVER")
                DisconnectDriverIfNecessary()
                _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED_IDLE
                _netWorking = True
                Return False
            End If
            ' Re-arms the countdown if something disabled the timer while the state stayed
            ' WAIT_FOR_IDLE.
            startWaiting = (Not _tmrWaitIdle.Enabled)
        End If
        If startWaiting Then
            'START WAITING FOR IDLE...
            Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " START WAITING FOR IDLE...")
            _tmrWaitIdle.SetEx(_netConfig.Idle.IdleSecs * 1000, True)
            _CnnStatus = CNN_STAT.CNN_STAT_CONNECTED_WAIT_FOR_IDLE
            _netWorking = True
            Return False
        End If
    End Function

    ''' <summary>
    ''' Throws with the driver's error number and text when the driver reports it could not connect.
    ''' </summary>
    Private Sub Connect()

        Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " CONNECTING")

        _driverConnected = _driver.Connect()
        If Not _driverConnected Then
            Throw New CALRAVELException(_driver.ErrorNumber, _driver.ErrorDescr)
        End If

    End Sub

    ''' <summary>
    ''' Full reset to NONE: clears the socket error, aborts tasks, releases the driver if allowed
    ''' and clears both polled flags; On Error Resume Next lets the remaining steps run after a
    ''' failure.
    ''' </summary>
    Private Sub Disconnect()
        On Error Resume Next
        Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Info, _name & " Disconnecting...")
        _socketError = False
        _CnnStatus = CNN_STAT.CNN_STAT_NONE
        _netWorking = False
        TasksAbort(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED)
        DisconnectDriverIfNecessary()
        _netPolled = False
        _devicesPolled = False
    End Sub

    ''' <summary>
    ''' For derived TaskExecuted code: the four socket error codes put the node into the
    ''' socket-error wait and abort that device's tasks with the same code; other codes are ignored
    ''' and exceptions are swallowed.
    ''' </summary>
    Protected Sub ProcessDefaultTaskError(ByVal te As Tasks.TaskExecution)
        Dim ex As CALRAVELException
        Dim dvAddress As String
        Dim e As CALRAVEL_ERR
        Try
            ex = te.Task.Command.Exception
            dvAddress = te.Task.Command.Device.Address
            If Not ex Is Nothing Then
                e = ex.ErrCode
                Select Case e
                    Case CALRAVEL_ERR.ERR_SOCK_SEND_DATA
                        ProcessSocketErrorEx()
                        'ABORT ALL TASKS WITH THIS ERROR CODE
                        TasksAbort(e, dvAddress)
                    Case CALRAVEL_ERR.ERR_SOCK_CONNECTION_BROKEN
                        ProcessSocketErrorEx()
                        'ABORT ALL TASKS WITH THIS ERROR CODE
                        TasksAbort(e, dvAddress)
                    Case CALRAVEL_ERR.ERR_SOCK_SEND_DATA_ECHO
                        ProcessSocketErrorEx()
                        'ABORT ALL TASKS WITH THIS ERROR CODE
                        TasksAbort(e, dvAddress)
                    Case CALRAVEL_ERR.ERR_SOCK_READ_DATA
                        ProcessSocketErrorEx()
                        'ABORT ALL TASKS WITH THIS ERROR CODE
                        TasksAbort(e, dvAddress)
                End Select
            End If
        Catch ex1 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Drops the driver if allowed, cancels and removes the running task if it has not finished,
    ''' then waits IdleAfterErrorSecs (5 gives 5000 ms) in WAIT_AFTER_SOCKET_ERROR.
    ''' </summary>
    Protected Sub ProcessSocketErrorEx()
        Tracer.Trace(t.CoreConnectionStatus, TraceLevel.Error, _name & " SOCKET ERROR!")
        'NEVER CAN BE SAFE IN KNOWING WHAT IS RUNNING AT A DEVICE WHEN THIS HAPPENS
        DisconnectDriverIfNecessary()
        If Not _currentTaskExecution Is Nothing Then
            If Not _currentTaskExecution.Task.Executed Then _currentTaskExecution.Task.Cancel(New CALRAVELException(CALRAVEL_ERR.ERR_DEVICE_DISCONNECTED))
            TaskRemove(_currentTaskExecution)
            _currentTaskExecution.Dispose()
            _currentTaskExecution = Nothing
            _driverBusy = False
        End If
        _socketError = False
        _tmrWaitConnection.SetEx(_netConfig.Idle.IdleAfterErrorSecs * 1000, True)
        _CnnStatus = CNN_STAT.CNN_STAT_WAIT_AFTER_SOCKET_ERROR
        _netWorking = True
        RequestComm(True)
    End Sub

    ''' <summary>
    ''' With KeepPortOpenedWhenSocketError set, the driver stays connected and _driverConnected
    ''' keeps its value.
    ''' </summary>
    Private Sub DisconnectDriverIfNecessary()
        Dim ncf As Drivers.NetConfig = _driver.Config
        If Not ncf.Port.KeepPortOpenedWhenSocketError Then
            _driver.Disconnect()
            _driverConnected = False
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Counts outstanding comm requests and enables _tmrComm while the count is above zero. Two
    ''' True calls and one False leave 1, so the timer stays on; the count never goes below 0.
    ''' </summary>
    Private Sub RequestComm(ByVal enqueue As Boolean)
        ' A Static local in an instance method keeps its value between calls and is kept per Node
        ' instance.
        Static _nMain As Long
        If enqueue Then
            _nMain += 1
        Else
            _nMain -= 1
            If _nMain < 0 Then _nMain = 0
        End If
        _tmrComm.Enabled = _nMain > 0
    End Sub
#End Region

    ''' <summary>
    ''' Creates the timers and queue before starting the thread, because the loop uses them at once;
    ''' the comm timer gets a 10 ms interval and starts enabled.
    ''' </summary>
    Private Sub InitBaseWork()

        'INIT BASE TIMERS
        _tmrComm = New TimerTimeout
        'TICKS ONLY WHEN REQUESTED MINIMUM INTERVAL
        _tmrComm.SetEx(10, True)
        _tmrPollingNet = New TimerTimeout
        _tmrPollingDevices = New TimerTimeout
        _tmrWaitConnection = New TimerTimeout
        _tmrWaitIdle = New TimerTimeout

        _d_MonitorDevicesChanged = AddressOf MonitorDevicesChanged_proc

        'INIT BASE WORKS
        _taskQueue = New Tasks.TaskQueue
        'THE MAIN CONTINUUS THREAD

        _mainContinuusThread = New ContinuusThread
        _mainContinuusThread.Start()
    End Sub

    ''' <summary>
    ''' Clearing _online first makes a still-running loop pass take the offline branch; Disconnect
    ''' then aborts queued tasks before the queue reference is dropped.
    ''' </summary>
    Private Sub TerminateWork()
        'STOP EXECUTION BY EXITING MAIN THREAD EXECUTION
        _online = False
        If Not _mainContinuusThread Is Nothing Then
            If Not _mainContinuusThread.Cancel Then
                _mainContinuusThread.Cancel()
                _mainContinuusThread = Nothing
            End If
        End If
        _tmrWaitConnection = Nothing
        _tmrWaitIdle = Nothing
        _tmrComm = Nothing
        _tmrPollingNet = Nothing


        Disconnect()
        _taskQueue = Nothing

    End Sub


    Public ReadOnly Property Parent() As Nodes
        Get
            Return _parent

        End Get
    End Property

    Public ReadOnly Property Address() As String
        Get
            Return _address
        End Get
    End Property

    Public ReadOnly Property Driver As Drivers.Driver
        Get
            Return _driver
        End Get
    End Property

    Public ReadOnly Property Devices() As Devices.Devices
        Get
            Return _devices
        End Get
    End Property

    Public ReadOnly Property Vars() As Vars.Vars
        Get
            Return _vars
        End Get
    End Property

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public ReadOnly Property Settings() As iSettings
        Get
            Return _settings
        End Get
    End Property

    Public ReadOnly Property Simulator As Simulator
        Get
            Return _simulator
        End Get
    End Property

    ''' <summary>
    ''' Overload for nodes without a simulator; a simulating config still gets a NodeSimulator in
    ''' the full overload.
    ''' </summary>
    Protected Sub InitBase(ByVal TheParent As Nodes, _
        ByVal TheNetConfig As NetConfig, _
        ByVal TheDriver As Drivers.Driver, _
        ByVal TheDevices As Devices.Devices)
        InitBase(TheParent, TheNetConfig, TheDriver, TheDevices, Nothing)
    End Sub

    ''' <summary>
    ''' Order matters: the simulator and driver receive Me before the devices, and InitBaseWork
    ''' comes last so the worker thread sees every field set. Settings are kept in a file named
    ''' after the address plus ".xml".
    ''' </summary>
    Protected Sub InitBase(ByVal TheParent As Nodes, _
        ByVal TheNetConfig As NetConfig, _
        ByVal TheDriver As Drivers.Driver, _
        ByVal TheDevices As Devices.Devices, _
        ByVal TheSimulator As Simulator)
        _parent = TheParent
        _address = Lang.NodeGetAddress(TheNetConfig)
        _name = "Node " & Lang.NodeGetFriendlyAddress(TheNetConfig)
        _settings = New XMLSettings(_address & ".xml", True)
        _vars = New Vars.Vars
        ' A simulating node without its own simulator gets the base one, which drives its SimVars.
        If TheSimulator Is Nothing AndAlso TheNetConfig.Simulating Then TheSimulator = New NodeSimulator
        _simulator = TheSimulator
        If Not _simulator Is Nothing Then
            _simulator.Init(Me)
        End If

        _netConfig = TheNetConfig
        _driver = TheDriver
        _driver.Init(Me, TheNetConfig)
        _devices = TheDevices
        _devices.Init(Me)
        InitBaseWork()
    End Sub

    ''' <summary>
    ''' Standard dispose pattern; finalization is suppressed after the managed cleanup.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Takes the node offline and stops the simulator, then stops the thread, calls Terminate and
    ''' disposes the driver and devices; the second simulator check covers one that was recreated
    ''' meanwhile.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called.
        If Not Me._disposed Then
            If disposing Then
                _disposeRequested = True
                _online = False
                'STOP SIMULATOR
                If Not _simulator Is Nothing Then
                    _simulator.Dispose()
                    _simulator = Nothing
                End If
                'STOP EXECUTION
                Try
                    TerminateWork()
                    Terminate()
                Catch ex As Exception
                    'SILENT, NOT SHOULD BE HERE
                End Try
                If Not _simulator Is Nothing Then
                    _simulator.Dispose()
                    _simulator = Nothing
                End If

                If Not _driver Is Nothing Then
                    _driver.Dispose()
                    _driver = Nothing
                End If
                'CLEAN VARIABLES
                If Not _devices Is Nothing Then
                    _devices.Dispose()
                End If
                _devices = Nothing
                _vars = Nothing
                _parent = Nothing

            End If

        End If
        ' Set even when disposing is False, so any later call returns at once.
        Me._disposed = True
    End Sub

    ''' <summary>
    ''' The write runs under the lock; the simulator and NodeOnline are then told the new value
    ''' outside it, and the worker loop notices the change on its next pass.
    ''' </summary>
    Public Property Online() As Boolean
        Get
            Return _online
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean
            Using _oLock.WaitToWrite()
                changed = (_online <> value)
                _online = value
            End Using
            If Not _simulator Is Nothing Then
                _simulator.OnLine = _online
            End If
            NodeOnline(_online)
        End Set
    End Property


End Class

''' <summary>
''' Non-CALRAVEL exceptions are wrapped so Ex is always a CALRAVELException.
''' </summary>
Public Class InfoErrorEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Always holds a CALRAVELException: the Exception overload wraps what it receives.
    ''' </summary>
    Private _ex As CALRAVELException
    Public ReadOnly Property Ex() As CALRAVELException
        Get
            Return _ex
        End Get
    End Property

    ''' <summary>
    ''' Chosen by overload resolution when the argument's static type is CALRAVELException, as in
    ''' MainWork's first catch block.
    ''' </summary>
    Public Sub New(ByVal ex As calravelException)
        _ex = ex

    End Sub

    Public Sub New(ByVal ex As Exception)
        _ex = New CALRAVELException(ex)
    End Sub

End Class

End Namespace
