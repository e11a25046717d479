Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.Tasks

Namespace Nodes.Devices

    ''' <summary>
    ''' Base of every device of a library. Init (overridden) sets the model strings and calls
    ''' InitBase, which makes the vars through CreateVars. Reads and writes of a var become tasks
    ''' on the node's queue (ReadVar / WriteVar → TaskAdd); the node's thread runs them through
    ''' NetRequest, which stores values with SetVarValueByNetRequest.
    ''' </summary>
    Public MustInherit Class Device
        Implements IDisposable

        Protected _parent As Devices
        Protected _vars As Vars.Vars
        Private _address As String
        Private _name As String
        Private _connected As Boolean
        ''' <summary>
        ''' Holds the window returned by DeviceWindowInstance and reuses it until that window raises
        ''' Disposed.
        ''' </summary>
        Private _deviceWindow As iDeviceWindow
        ''' <summary>
        ''' Both delegates are created once in InitBase and are Nothing before it runs. The
        ''' d_NetRequest and VarChanged properties return them.
        ''' </summary>
        Private _d_NetRequest As d_NetRequest
        Private _d_VarChanged As d_VarChanged
        ''' <summary>
        ''' Makes Dispose run its body only once, so a second call returns at once.
        ''' </summary>
        Private _disposed As Boolean

        Public MustOverride Sub Init(ByVal TheParent As Devices, ByVal TheVarAddress As VarAddress)
        Protected MustOverride Sub CreateVars(ByVal TheVarAddress As VarAddress)
        Protected Friend MustOverride Function ReadTasksAreLinked(ByVal task1 As Tasks.Task, ByVal task2 As Tasks.Task) As Boolean
        Protected Friend MustOverride Function ReadVar(ByVal var As Var, ByVal args As ArrayList) As TaskAsyncResult
        Protected Friend MustOverride Function WriteVar(ByVal var As Var, ByVal args As ArrayList) As TaskAsyncResult
        Protected MustOverride Sub VarIsChanged(ByVal var As Var, ByVal reason As VAR_CHANGED_REASON)
        Protected MustOverride Sub NetRequest(ByVal args As TaskCommandEventArgs)
        Protected MustOverride ReadOnly Property DeviceWindowInstance As iDeviceWindow
        Protected MustOverride Sub Terminate()
        Public MustOverride Property Tracing As Boolean
        Public MustOverride ReadOnly Property DeviceType As DEVICE_TYPE
        Public MustOverride ReadOnly Property DeviceModel As String
        Public MustOverride ReadOnly Property DeviceOrigin As String
        Public MustOverride ReadOnly Property EnumDeviceModel As Short

        ''' <summary>
        ''' Order matters here. _name reads DeviceModel, so the override must already answer it:
        ''' model "M" and address "12" give "M 12". The Vars collection and both delegates exist
        ''' before CreateVars runs, so the vars made there can be added and can be given VarChanged.
        ''' </summary>
        Protected Sub InitBase(ByVal TheParent As Devices, ByVal TheVarAddress As VarAddress)
            _parent = TheParent
            _address = TheVarAddress.DeviceAddress
            _name = DeviceModel & " " & _address
            _vars = New Vars.Vars
            _d_NetRequest = AddressOf NetRequest
            _d_VarChanged = AddressOf VarChanged_Proc
            CreateVars(TheVarAddress)
        End Sub

        ''' <summary>
        ''' Vars report here; interval and monitor changes also reset the node's polling.
        ''' </summary>
        Private Sub VarChanged_Proc(ByVal var As Var, ByVal reason As VAR_CHANGED_REASON)
            VarIsChanged(var, reason)
            ' Value changes stop here. The null checks keep a device that is not yet in a Devices
            ' with a node, or a node without a parent, from throwing.
            If reason <> VAR_CHANGED_REASON.VC_VALUE AndAlso _parent IsNot Nothing AndAlso _parent.Parent IsNot Nothing Then
                _parent.Parent.MonitorDevicesChanged.Invoke()
            End If
        End Sub

        Protected Function TaskAdd(ByVal task As Tasks.Task, ByVal priority As TASK_PRIORITY) As TaskAsyncResult
            ' The task goes to the node's queue. This works only once the device sits in a Devices
            ' that has a node.
            Return _parent.Parent.TaskAdd(task, priority)
        End Function

        Protected Sub SetVarValueByNetRequest(ByVal var As Var, ByVal value As Object)
            ' The var must implement Internal.iVarToDriver, or the cast throws
            ' InvalidCastException.
            CType(var, Internal.iVarToDriver).SetVarValue(value)
        End Sub

        ''' <summary>
        ''' The var is found by its EnumID.
        ''' </summary>
        Protected Sub SetVarValueByNetRequest(ByVal enumID As Short, ByVal value As Object)
            ' Looks up the var with ItemFromID and goes through the Var overload, including its
            ' cast.
            SetVarValueByNetRequest(_vars.ItemFromID(enumID), value)
        End Sub

        Friend ReadOnly Property d_NetRequest As d_NetRequest
            Get
                Return _d_NetRequest
            End Get
        End Property

        Friend ReadOnly Property VarChanged As d_VarChanged
            Get
                Return _d_VarChanged
            End Get
        End Property

        ''' <summary>
        ''' True while at least one var is monitored.
        ''' </summary>
        Public ReadOnly Property Monitor As Boolean
            Get
                ' Computed on every read by walking all vars. An empty set gives False.
                For Each v As Var In _vars
                    If v.VarMon <> VAR_MON.VM_NONE Then Return True
                Next
                Return False
            End Get
        End Property

        Public Property Connected As Boolean
            Get
                Return _connected
            End Get
            Set(ByVal value As Boolean)
                ' The value is only stored. No event or check follows a change.
                _connected = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                ' Replaces the DeviceModel-plus-address name built by InitBase.
                _name = value
            End Set
        End Property

        Public ReadOnly Property Address As String
            Get
                Return _address
            End Get
        End Property

        Public ReadOnly Property Parent As Devices
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property Vars As Vars.Vars
            Get
                Return _vars
            End Get
        End Property

        ''' <summary>
        ''' One window per device, made by DeviceWindowInstance on first use and again after it
        ''' has been closed and disposed. Nothing for a device without a window.
        ''' </summary>
        Public ReadOnly Property DeviceWindow As iDeviceWindow
            Get
                ' A window is made only when none is cached. The Disposed handler then clears the
                ' field, so the next read builds a fresh one.
                If _deviceWindow Is Nothing Then
                    _deviceWindow = DeviceWindowInstance
                    If _deviceWindow IsNot Nothing Then
                        AddHandler _deviceWindow.Disposed, AddressOf DeviceWindow_Disposed
                    End If
                End If
                Return _deviceWindow
            End Get
        End Property

        Private Sub DeviceWindow_Disposed()
            _deviceWindow = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _disposed Then Return
            _disposed = True
            ' Uses the field rather than DeviceWindow, so Dispose closes a window that already
            ' exists but never creates one. The window is closed before Terminate runs.
            If _deviceWindow IsNot Nothing Then _deviceWindow.Close()
            Terminate()
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
