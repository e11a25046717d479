Imports Peldedor.Calcara.Threading.ResourceLocks
Imports CALRAVEL.Nodes.Vars

Namespace Nodes.Devices

    ''' <summary>
    ''' The devices of a node, keyed by device address. Each library picks the device class from
    ''' the model in Add(VarAddress) and hands the initialised device to Add(Device), which also
    ''' puts its vars into the node's and the nodes' Vars.
    ''' </summary>
    Public MustInherit Class Devices
        Implements IEnumerable
        Implements IDisposable

        Protected _parent As Node
        Private _collDevices As New Collection
        Private _oLock As New OneManyResourceLock

        Public MustOverride Function Add(ByVal TheVarAddress As VarAddress) As Device
        Public MustOverride Sub Init(ByVal TheParent As Node)

        Protected Sub InitBase(ByVal TheParent As Node)
            _parent = TheParent
        End Sub

        ''' <summary>
        ''' A device already stored under the same address is kept. The node then polls at its
        ''' working interval, since it has something to poll.
        ''' </summary>
        Public Sub Add(ByVal TheDevice As Device)
            Using _oLock.WaitToWrite
                If _collDevices.Contains(TheDevice.Address) Then Return
                _collDevices.Add(TheDevice, TheDevice.Address)
            End Using
            For Each v As Var In TheDevice.Vars
                _parent.Vars.Add(v)
                If _parent.Parent IsNot Nothing Then _parent.Parent.Vars.Add(v)
            Next
            _parent.MonitorDevicesChanged.Invoke()
        End Sub

        Public Function Contains(ByVal TheAddress As String) As Boolean
            Using _oLock.WaitToRead
                Return _collDevices.Contains(TheAddress)
            End Using
        End Function

        Default Public ReadOnly Property Item(ByVal TheAddress As String) As Device
            Get
                Using _oLock.WaitToRead
                    Return DirectCast(_collDevices.Item(TheAddress), Device)
                End Using
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _collDevices.Count
            End Get
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return _parent
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Using _oLock.WaitToRead
                Return _collDevices.GetEnumerator()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each dev As Device In _collDevices
                dev.Dispose()
            Next
            _collDevices.Clear()
            _parent = Nothing
        End Sub
    End Class

End Namespace
