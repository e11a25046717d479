' Keeps the set of driver nodes of a network, each loaded from the driver assembly named in its
' NetConfig and keyed by its address string. Add either returns the node already stored under that
' address or builds a new one: it initializes the node with this owner and applies the shared
' priority before insertion, then applies the online state after it. Later Priority and Online
' changes reach each node through a copied list that those setters walk. Single lookups take the
' read side of the one-many lock and insertion takes the write side, while whole-collection walks
' use a copied list so calls into nodes run outside the lock. Reports passed to the two exposed
' delegates are re-raised as Info and InfoError events until disposal begins.
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports Peldedor.Calcara.Events
Imports Peldedor.Calcara.Reflection
Imports Peldedor.Galvalia.NetTrace

Namespace Nodes
    Public Class Nodes
        Implements IDisposable
        Implements IEnumerable

        ''' <summary>
        ''' _disposed records that cleanup has run. _disposeRequested is set first in Dispose and is
        ''' the flag the forwarding procedures check, so events stop even while nodes are still
        ''' being disposed.
        ''' </summary>
        Private _disposed As Boolean = False
        Private _disposeRequested As Boolean = False
        Private _bTracing As Boolean
        Private _online As Boolean

        ''' <summary>
        ''' Holds the nodes keyed by their Address and is read through Contains, Item and
        ''' SnapshotNodes.
        ''' </summary>
        Private _collNodes As New Collection
        ''' <summary>
        ''' Priority given to nodes that Add creates. The Priority setter updates it and also pushes
        ''' it to the nodes that already exist.
        ''' </summary>
        Private _priority As Threading.ThreadPriority = Threading.ThreadPriority.Normal
        Private _vars As New Vars.Vars
        ''' <summary>
        ''' Guards _online and the collection. Dispose changes the collection without taking it.
        ''' </summary>
        Dim _oLock As New OneManyResourceLock
        ''' <summary>
        ''' Serializes the whole check-and-create in Add, so two callers with the same address
        ''' cannot both load a driver. It is separate from _oLock, so readers are not blocked while
        ''' an assembly loads.
        ''' </summary>
        Private _addLock As New Object
        ''' <summary>
        ''' These delegates are created once and handed out through OnInfoError and OnInfo. They
        ''' route into the two forwarding procedures below.
        ''' </summary>
        Private _dInfoError As New d_InfoError(AddressOf OnInfoError_Proc)
        Private _dInfo As New d_Info(AddressOf OnInfo_Proc)

#Region "Events here..."

        ''' <summary>
        ''' Stores event handlers by string key, so only events that have subscribers take an entry.
        ''' </summary>
        Private _events As New System.ComponentModel.EventHandlerList

        Private Const _infoErrorEventKey As String = "InfoErrorEvent"
        Public Custom Event InfoError As EventHandler(Of InfoErrorEventArgs)
            AddHandler(ByVal value As EventHandler(Of InfoErrorEventArgs))
                Me._events.AddHandler(_infoErrorEventKey, value)
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of InfoErrorEventArgs))
                Me._events.RemoveHandler(_infoErrorEventKey, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As InfoErrorEventArgs)
                Dim handler As EventHandler(Of InfoErrorEventArgs)
                ' EventHandlerList keeps all handlers added under one key combined in a single
                ' delegate, and this cast recovers it for InvocationHelper.
                handler = CType(Me._events(_infoErrorEventKey), EventHandler(Of InfoErrorEventArgs))
                InvocationHelper(Of EventHandler(Of InfoErrorEventArgs)).Invoke(handler, sender, e)
            End RaiseEvent
        End Event

        Private Const _infoEventKey As String = "InfoEvent"
        Public Custom Event Info As EventHandler(Of InfoNodeEventArgs)
            AddHandler(ByVal value As EventHandler(Of InfoNodeEventArgs))
                Me._events.AddHandler(_infoEventKey, value)
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of InfoNodeEventArgs))
                Me._events.RemoveHandler(_infoEventKey, value)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As InfoNodeEventArgs)
                Dim handler As EventHandler(Of InfoNodeEventArgs)
                handler = CType(Me._events(_infoEventKey), EventHandler(Of InfoNodeEventArgs))
                InvocationHelper(Of EventHandler(Of InfoNodeEventArgs)).Invoke(handler, sender, e)
            End RaiseEvent
        End Event

#End Region

        ''' <summary>
        ''' Callers report errors and info into this object through these delegates, which stay the
        ''' same for the object's lifetime.
        ''' </summary>
        Public ReadOnly Property OnInfoError() As d_InfoError
            Get
                Return Me._dInfoError
            End Get
        End Property

        Public ReadOnly Property OnInfo() As d_Info
            Get
                Return Me._dInfo
            End Get
        End Property

        Private Sub OnInfoError_Proc(ByVal sender As Object, ByVal e As InfoErrorEventArgs)
            ' Once Dispose has started, reports are dropped instead of raised.
            If Me._disposeRequested Then Return
            RaiseEvent InfoError(sender, e)
        End Sub

        Private Sub OnInfo_Proc(ByVal sender As CALRAVEL.Nodes.Node, ByVal e As InfoNodeEventArgs)
            ' Same disposal check as the error path, so info reports also stop once Dispose has
            ' started.
            If Me._disposeRequested Then Return
            RaiseEvent Info(sender, e)
        End Sub

        Public Property Tracing() As Boolean
            Get
                Return _bTracing
            End Get
            Set(ByVal value As Boolean)
                _bTracing = value
                ' Also switches the shared Tracer, so the setting affects all tracing that goes
                ' through Tracer and not only this instance.
                Tracer.Enabled = value
            End Set
        End Property

        Public Sub TracingShowTags()
            ' Any failure of the tag dialog is swallowed, so this never throws.
            Try
                Tracer.ShowTraceTagDialog(Nothing)
            Catch ex As Exception

            End Try
        End Sub

        Public WriteOnly Property Priority() As Threading.ThreadPriority
            Set(ByVal value As Threading.ThreadPriority)
                ' The value is stored first so that nodes created later by Add get it. Existing
                ' nodes are updated from a copied list taken outside the lock.
                Me._priority = value
                For Each node As Node In Me.SnapshotNodes()
                    node.Priority = value
                Next
            End Set
        End Property

#Region "On line properties"

        Public Property Online() As Boolean
            Get
                Using Me._oLock.WaitToRead
                    Return Me._online
                End Using
            End Get
            Set(ByVal value As Boolean)
                ' Only the flag is written under the lock. Nodes are told afterwards, so their
                ' Online setters run without it being held.
                Using Me._oLock.WaitToWrite
                    Me._online = value
                End Using
                'Propagate on line request to all nodes
                For Each node As Node In Me.SnapshotNodes()
                    node.Online = value
                    ' Nodes are switched one at a time with a 10 ms pause between them, so with 20
                    ' nodes the setter takes at least 200 ms.
                    Threading.Thread.Sleep(10)
                Next
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Returns the stored node when its address is already present. Otherwise it loads the
        ''' driver assembly, requires exactly one type inheriting from Node, and creates,
        ''' initializes and stores an instance. Any error is traced with its message and rethrown
        ''' unchanged.
        ''' </summary>
        Public Function Add(ByRef TheNetConfig As Drivers.NetConfig) As Node
            Dim drvType As Type = Nothing
            Dim assDriver As Reflection.Assembly
            Dim drvInstance As Node = Nothing
            Try
                Globals.Lang.NetConfigNormalize(TheNetConfig)
                ' The lookup uses the key from NodeGetAddress, but insertion uses the node's own
                ' Address, so an existing node is found only when the two agree.
                Dim key As String = Globals.Lang.NodeGetAddress(TheNetConfig)
                SyncLock Me._addLock
                ' Contains is read here without _oLock. _addLock keeps other Add calls out, and
                ' Add is what inserts.
                If Not Me._collNodes.Contains(key) Then
                    '*****************************************
                    'Create the proper driver instance.
                    Try
                        assDriver = _
                            AssemblyEx.LoadAssembly( _
                                TheNetConfig.Assembly.FilePath + TheNetConfig.Assembly.FileName)
                        Dim loTypes As List(Of Type) = assDriver.FindAnyObjectInheritingFrom("Node")

                        ' A count of zero or of several matching types is rejected, because either
                        ' case leaves no single driver type.
                        If loTypes.Count <> 1 Then
                            Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_UNSUPPORTED_DRIVER)
                        End If
                        drvType = loTypes.Item(0)
                        drvInstance = CType(assDriver.CreateInstance(drvType.FullName), Node)

                    Catch ex As Exception
                        ' Any failure while loading or instantiating, including the count check
                        ' above, surfaces as ERR_UNSUPPORTED_DRIVER with the original as the inner
                        ' exception.
                        Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_UNSUPPORTED_DRIVER, ex)
                    End Try

                    ' Init and Priority are applied before the node is added to the collection, so
                    ' a copied list never holds a node that has not been through them.
                    drvInstance.Init(Me, TheNetConfig)
                    drvInstance.Priority = Me._priority
                    Using Me._oLock.WaitToWrite
                        Me._collNodes.Add(drvInstance, drvInstance.Address)
                    End Using
                    ' Online is applied after insertion. If the Online setter changed the flag
                    ' while this node was being built, its copied list may have missed the node,
                    ' and this brings the node in line.
                    drvInstance.Online = Me._online

                    Tracer.Trace(t.CoreNodeRuntimeCreation, TraceLevel.Info, "Node created: " + drvInstance.Address)
                    '*****************************************
                Else
                    Return DirectCast(Me._collNodes.Item(key), Node)
                End If
                End SyncLock
            Catch ex As Exception
                Tracer.Trace(t.CoreNodeRuntimeCreation, TraceLevel.Error, ex.Message)
                Throw
            End Try

            Return drvInstance
        End Function

        ''' <summary>
        ''' Resolves a variable by address. It gets or creates the node, adds the device on that
        ''' node, marks the device connected and looks the variable up by FullAddress. Exceptions
        ''' from node or device creation pass through unchanged.
        ''' </summary>
        Public Function Add(ByRef TheVarAddress As Vars.VarAddress) As Vars.Var
            Dim drvNode As Node = Nothing
            Dim drvDevice As Devices.Device
            Dim theVar As Vars.Var = Nothing

            Try
                drvNode = Me.Add(TheVarAddress.NetConfig)
                drvDevice = drvNode.Devices.Add(TheVarAddress)
                drvDevice.Connected = True
                Try
                    ' A failed lookup is replaced by a CALRAVELException carrying the full address.
                    theVar = drvDevice.Vars.Item(TheVarAddress.FullAddress)
                Catch ex As Exception
                    Throw New Exceptions.CALRAVELException(Exceptions.CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, TheVarAddress.FullAddress)
                End Try

            Catch ex As Exception
                Throw
            End Try

            Return theVar
        End Function

        Public Function Contains(ByVal TheAddress As String) As Boolean
            ' Only the read lock is held, so the answer can be stale by the time the caller acts;
            ' Add repeats its own check.
            Using Me._oLock.WaitToRead
                Return Me._collNodes.Contains(TheAddress)
            End Using
        End Function

        Default Public ReadOnly Property Item(ByVal TheAddress As String) As Node
            Get
                Using Me._oLock.WaitToRead
                    ' A missing address makes Collection.Item throw rather than return Nothing.
                    Return DirectCast(Me._collNodes.Item(TheAddress), Node)
                End Using
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' The lock covers only copying the nodes. The caller iterates the copy without it.
            Return Me.SnapshotNodes().GetEnumerator()
        End Function

        ''' <summary>
        ''' Copies the nodes under the read lock so that Priority, Online and enumeration can call
        ''' into nodes without holding it.
        ''' </summary>
        Private Function SnapshotNodes() As List(Of Node)
            Dim lst As New List(Of Node)
            Using Me._oLock.WaitToRead
                For Each n As Node In Me._collNodes
                    lst.Add(n)
                Next
            End Using
            Return lst
        End Function

        Public ReadOnly Property Vars() As Vars.Vars
            Get
                Return Me._vars
            End Get
        End Property

#Region "IDispose stuff here..."

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub Dispose(ByVal disposing As Boolean)
            ' Set before the _disposed check, so a repeated Dispose still keeps the forwarders
            ' silent.
            Me._disposeRequested = True
            If Not Me._disposed Then
                ' If disposing equals true, dispose all managed 
                ' and unmanaged resources.
                If disposing Then
                    ' Dispose managed resources.
                    Me._disposeRequested = True
                    ' Nodes are disposed in collection order with a 100 ms pause between them. The
                    ' collection is then released, so members that read it cannot be used after
                    ' disposal.
                    For Each drvInstance As Node In Me._collNodes
                        ' the node is responsible to set for its children to dispose too...
                        drvInstance.Dispose()
                        System.Threading.Thread.Sleep(100)
                    Next
                    Me._collNodes = Nothing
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
End Namespace
