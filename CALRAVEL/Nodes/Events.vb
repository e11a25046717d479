' Declares delegate signatures for node information events and error information events.
Namespace Nodes
    Public Delegate Sub d_Info(ByVal sender As Node, ByVal e As InfoNodeEventArgs)

#Region "Dll to EXE"
    Public Delegate Sub d_InfoError(ByVal sender As Object, e As InfoErrorEventArgs)

#End Region
End Namespace
