' Runs a simulation loop for a node. Setting OnLine to True starts a background ContinuusThread,
' whose DoWork pass walks the node's variables and asks each SimVar under change monitoring to
' generate a sample; setting it to False cancels the thread. Derived simulators must call InitBase
' from Init before going online, because both the loop and Vars read the parent node. SimVar is
' the base for simulated variables and adds a phase offset that the sine generators add to their
' argument. Reports sent to _d_DataReceived are re-raised as DataReceived until disposal begins.
Imports System.ComponentModel
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Drivers
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Calcara.Events
Imports Peldedor.Galvalia.NetTrace

Namespace Simulate
    Public MustInherit Class Simulator
        Implements IDisposable

        Private _disposed As Boolean = False
        ''' <summary>
        ''' Checked by DataReceived_Proc and set in Dispose, so late data reports are dropped.
        ''' </summary>
        Private _disposeRequested As Boolean = False

        'Core var
        Protected _parent As Node
        Protected _onLine As Boolean
        ''' <summary>
        ''' Drives the simulation; each DoWork pass runs Simulate with the thread's cancel event.
        ''' </summary>
        Private WithEvents _mainContinuusThread As New ContinuusThread
        Dim _oLock As New OneManyResourceLock
#Region "Events"

        '******************************Begin
        '*
        '* Events are defined here.
        '*
        Private _events As New EventHandlerList

        'Classic event
        Private Const _dataReceivedEventKey As String = "DataReceivedEvent"
        Public Custom Event DataReceived As EventHandler(Of NetDataReceivedEventArgs)
            AddHandler(ByVal value As EventHandler(Of NetDataReceivedEventArgs))
                Me._events.AddHandler(_dataReceivedEventKey, value)
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of NetDataReceivedEventArgs))
                Me._events.RemoveHandler(_dataReceivedEventKey, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As System.Object, ByVal e As NetDataReceivedEventArgs)
                Dim handler As EventHandler(Of NetDataReceivedEventArgs)
                handler = CType(Me._events(_dataReceivedEventKey), EventHandler(Of NetDataReceivedEventArgs))
                InvocationHelper(Of EventHandler(Of NetDataReceivedEventArgs)).Invoke(handler, sender, e)
            End RaiseEvent
        End Event

        ''Delegate and procedure to be used with NetDataReceivedEvent
        Protected _d_DataReceived As New d_NetDataReceived(AddressOf DataReceived_Proc)
        ''' <summary>
        ''' Target of _d_DataReceived; it forwards to the event unless disposal has begun.
        ''' </summary>
        Private Sub DataReceived_Proc(ByVal sender As Object, ByVal e As NetDataReceivedEventArgs)
            If _disposeRequested Then
                Return
            End If
            RaiseEvent DataReceived(sender, e)
        End Sub

        '*************************end
        '*
        '* Events are defined here.
        '*

#End Region

#Region "Base properties"

        ''' <summary>
        ''' Get the parent node.
        ''' </summary>
        Public ReadOnly Property Parent() As Node
            Get
                Return Me._parent
            End Get
        End Property

        Public ReadOnly Property Vars() As Nodes.Vars.Vars
            Get
                ' Dereferences _parent, so this needs InitBase to have run and fails after
                ' disposal.
                Return Me._parent.Vars
            End Get
        End Property

        Public Property OnLine() As Boolean
            Get
                Using Me._oLock.WaitToRead
                    Return Me._onLine
                End Using
            End Get
            Set(ByVal value As Boolean)
                Using Me._oLock.WaitToWrite
                    ' Setting the current state again returns early, so the thread is never
                    ' started twice or cancelled twice in a row.
                    If value = Me._onLine Then
                        Return
                    End If
                    Me._onLine = value

                    If Me._onLine Then
                        ' Start and Cancel run under the write lock, so OnLine is not read while
                        ' the thread is being started or cancelled.
                        Me._mainContinuusThread.Start()
                    Else
                        Me._mainContinuusThread.Cancel()
                    End If
                End Using
            End Set
        End Property

#End Region

        Private Sub _MainContinuusThread_DoWork(ByVal CancelThread As System.Threading.ManualResetEvent) Handles _mainContinuusThread.DoWork
            Me.Simulate(CancelThread)
        End Sub

        Protected Overridable Sub Simulate(ByVal CancelThread As System.Threading.ManualResetEvent)
            ' Every item in the parent's Vars must be a SimVar, because the typed loop variable
            ' makes any other kind throw an InvalidCastException.
            For Each v As SimVar In Me._parent.Vars
                ' Only variables monitored as VM_CHANGED generate samples. Others are skipped but
                ' still followed by the cancellation check.
                If v.VarMon = Nodes.Vars.VAR_MON.VM_CHANGED Then
                    v.SimGenerate()
                End If
                ' The cancel event is polled without waiting after each variable, so Cancel takes
                ' effect in the middle of a pass.
                If CancelThread.WaitOne(0, False) Then
                    Exit For
                End If
            Next
            ' Pauses 100 ms after each pass, including a pass that was cancelled.
            System.Threading.Thread.Sleep(100)
        End Sub

        ''' <summary>
        ''' Call this from derived class.
        ''' </summary>
        ''' <param name="TheParent"></param>
        ''' <remarks></remarks>
        Protected Sub InitBase(ByVal TheParent As Node)
            Me._parent = TheParent
        End Sub

        Public MustOverride Sub Init(ByVal TheParent As Node)
        Protected MustOverride Sub Terminate()

#Region "IDispose stuff here..."

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposed Then
                ' If disposing equals true, dispose all managed 
                ' and unmanaged resources.
                If disposing Then
                    ' Dispose managed resources.
                    Me._disposeRequested = True
                    ' Cancels the loop, then drops the thread and the parent references.
                    If Not (Me._mainContinuusThread Is Nothing) Then
                        Me._mainContinuusThread.Cancel()
                        Me._mainContinuusThread = Nothing
                    End If
                    Me._parent = Nothing
                End If
                ' Call the appropriate methods to clean up 
                ' unmanaged resources here.
                ' If disposing is false, 
                ' only the following code is executed.
            End If
            Me._disposed = True
        End Sub

#End Region
    End Class

    Public MustInherit Class SimVar
        Inherits Nodes.Vars.Var

        ''' <summary>
        ''' Phase in radians added to the sine argument. Since each sample advances the argument by
        ''' 0.05, a phase of 1 shifts the wave by 20 samples.
        ''' </summary>
        Protected _phase As Integer = 0
        Dim _oLock As New OneManyResourceLock
        Public MustOverride Function SimGenerate() As Boolean

        Public Property SimPhase() As Integer
            Get
                Using Me._oLock.WaitToRead
                    Return Me._phase
                End Using
            End Get
            Set(ByVal value As Integer)
                Using Me._oLock.WaitToWrite
                    Me._phase = value
                End Using
            End Set
        End Property

        Public Sub New(ByVal TheParent As Nodes.Devices.Device, ByVal TheVarAddress As Nodes.Vars.VarAddress)
            MyBase.New(TheParent, TheVarAddress)
        End Sub
    End Class
End Namespace

Namespace Simulate
    ''' <summary>
    ''' The simulator of a simulating node that brings none of its own: it runs the base
    ''' Simulate pass over the node's SimVars.
    ''' </summary>
    Friend Class NodeSimulator
        Inherits Simulator

        ''' <summary>
        ''' Stores the parent and nothing else; this simulator needs no other setup.
        ''' </summary>
        Public Overrides Sub Init(ByVal TheParent As Node)
            InitBase(TheParent)
        End Sub

        Protected Overrides Sub Terminate()
        End Sub
    End Class
End Namespace
