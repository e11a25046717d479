' Base class for a network task bound to one driver, device and variable. Execute sends the task
' to the device's network-request delegate and records the outcome as a success flag and a
' CALRAVELException instead of throwing. SetExceptionEx mirrors any failure onto the variable. A
' task can instead take its result from another command through ReadLinkedResult, after which
' Execute does nothing. For poll requests, disposal clears the variable's ReadRequested flag.
Imports CALRAVEL.Exceptions
Imports Peldedor.Calcara.Threading.Tasks
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Galvalia.NetTrace
Imports System
Namespace Nodes.Tasks
    Public MustInherit Class TaskCommand
        Inherits Peldedor.Calcara.Threading.Tasks.TaskCommand

        Protected _driver As Driver
        Protected _device As [Device]
        Protected _var As [Var]
        Protected _pollRequest As Boolean
        ''' <summary>
        ''' Holds the result of the variable's ProtocolConfig.Clone taken at construction, so the
        ''' task works from its own object rather than the variable's.
        ''' </summary>
        Protected _pc As ProtocolConfig
        Protected _action As TASK_ACTION
        Private _started As Boolean
        Protected _stepCmd As Integer = 0
        Protected _success As Boolean = False
        ''' <summary>
        ''' Set once ReadLinkedResult has run. From then on Execute returns at once and any further
        ''' linked result is ignored.
        ''' </summary>
        Private _linkExecuted As Boolean
        Protected _ex As CALRAVELException = Nothing
        ''' <summary>
        ''' Taken only by ReadLinkedResult; Execute and the property accessors do not use it.
        ''' </summary>
        Dim _oLock As New OneManyResourceLock
        Protected Friend Sub New(ByVal driver As Driver, ByVal device As [Device], ByVal var As [Var], ByVal PollRequest As Boolean)
            MyBase.New()
            Me._driver = driver
            Me._device = device
            Me._var = var
            ' var must not be Nothing, because its ProtocolConfig is read here.
            Me._pc = Me._var.ProtocolConfig.Clone
            Me._pollRequest = PollRequest
        End Sub

        Public Overrides Function ToString() As String
            Dim l As New System.Text.StringBuilder
            l.Append("Task Action: ")
            l.Append(Me._action.ToString)
            l.Append(" Var: ")
            If Me._var IsNot Nothing Then
                l.Append(Me._var.Address.FullFriendlyAddress)
            Else
                l.Append("null")
            End If
            Return l.ToString()
        End Function

        Public ReadOnly Property PollRequest() As Boolean
            Get
                Return Me._pollRequest
            End Get
        End Property

        Protected Overloads Sub Dispose()
            ' Only tasks created as poll requests reset the variable's ReadRequested flag, and
            ' they do so before the base disposal.
            If Me._pollRequest Then
                Me._var.ReadRequested = False
            End If
            MyBase.Dispose()
        End Sub

        Public Sub DriverRequest(ByVal args As TaskCommandEventArgs)
            ' Goes to the driver's delegate, whereas Execute goes to the device's.
            Me._driver.d_NetRequest.Invoke(args)
        End Sub

        Public Overrides Sub Execute()
            ' Each task has it local ProtocolConfig from Var ad execution time
            If Me._linkExecuted Then Return
            Me._started = True
            Dim tget As New TaskCommandEventArgs(Me)
            Dim errCode As CALRAVEL_ERR
            Dim success As Boolean = True
            errCode = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
            ' Cleared before each run so that a failure from an earlier run cannot make this run
            ' look failed.
            Me._ex = Nothing 'IMPORTANT FOR VARRUNRUNREAD Regeneration
            Try
                Tracer.Trace(t.CoreTask, TraceLevel.Info, Me.ToString + " - invoking driver")
                ' Failures are recorded rather than thrown. A CALRAVELException is kept as is; other
                ' errors become ERR_CODE with only their message.
                Me._device.d_NetRequest.Invoke(tget)

            Catch ex As CALRAVELException
                Me._ex = ex
            Catch ex As Exception
                Me._ex = New CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_CODE, ex.Message)
            Finally
                ' Success depends only on whether an exception was recorded, so a request that
                ' returns normally counts as success.
                Me._success = Me._ex Is Nothing
                If Not Me._success Then
                    ' SetExceptionEx stores the failure both on the base task and on the variable.
                    Me.SetExceptionEx(Me._ex)
                    Tracer.Trace(t.CoreTask, TraceLevel.Error, Me.ToString + " - Executed: " + Me._ex.Message)
                End If
            End Try
        End Sub

        Public Overrides ReadOnly Property Success() As Boolean
            Get
                Return Me._success
            End Get
        End Property

        ''' <summary>
        ''' Load the values of the publish values inside the potentially pending Pull requests.
        ''' </summary>
        ''' <param name="cmd"></param>
        ''' <remarks></remarks>
        Friend Sub ReadLinkedResult(ByVal cmd As TaskCommand)
            If Me._linkExecuted Then
                Return
            End If
            ' Under the write lock, the other command's Args and RtnArgs replace this task's, and
            ' its Success and Exception are taken over.
            Using Me._oLock.WaitToWrite
                Try
                    MyBase.Args.Clear()
                    For Each p As Object In cmd.Args
                        MyBase.Args.Add(p)
                    Next
                    MyBase.RtnArgs.Clear()
                    For Each p As Object In cmd.RtnArgs
                        MyBase.RtnArgs.Add(p)
                    Next
                    Me._success = cmd.Success
                    Me._ex = cmd.Exception
                Catch ex As Exception
                    Me._success = False
                    ' A failure while copying becomes a failed result that wraps the error.
                    Me._ex = New CALRAVELException(ex)
                Finally
                    If Me._ex IsNot Nothing Then Me.SetExceptionEx(Me._ex)
                    'Finally is important here to cancel immediatly the pending pull.
                    Me._linkExecuted = True
                End Try
            End Using
        End Sub

        Public Property Action() As TASK_ACTION
            Get
                Return Me._action
            End Get
            Set(ByVal value As TASK_ACTION)
                Me._action = value
            End Set
        End Property

        Public ReadOnly Property Driver() As Driver
            Get
                Return Me._driver
            End Get
        End Property

        Public ReadOnly Property Device() As [Device]
            Get
                Return Me._device
            End Get
        End Property

        Public ReadOnly Property Var() As [Var]
            Get
                Return Me._var
            End Get
        End Property

        Public Property ProtocolConfig() As ProtocolConfig
            Get
                Return Me._pc
            End Get
            Set(ByVal value As ProtocolConfig)
                ' The value is cloned, so the caller's object can change afterwards without
                ' affecting the task. A Nothing value throws here.
                Me._pc = value.Clone()
            End Set
        End Property

        Public Property StepCmd() As Integer
            Get
                Return Me._stepCmd
            End Get
            Set(ByVal value As Integer)
                Me._stepCmd = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base Exception with the CALRAVELException type. Setting it goes through
        ''' SetExceptionEx, so the base task and the variable stay in step.
        ''' </summary>
        Public Shadows Property Exception() As CALRAVELException
            Get
                Return Me._ex
            End Get
            Set(ByVal value As CALRAVELException)
                Call SetExceptionEx(value)
            End Set
        End Property

        Friend Sub SetExceptionEx(ByVal ex As CALRAVELException)
            MyBase.Exception = ex
            Me._ex = ex
            ' Only non-null exceptions reach the variable, so clearing the task's exception leaves
            ' the variable's last error in place.
            If Me._ex IsNot Nothing AndAlso Me._var IsNot Nothing Then
                Me._var.Exception = Me._ex
            End If
        End Sub

    End Class
End Namespace
