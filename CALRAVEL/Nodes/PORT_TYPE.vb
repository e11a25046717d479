' Lists the driver port kinds and declares delegates for received network data and task requests.
' PT_NONE is zero, so an unset NetConfigPort.Type reads as PT_NONE.
Namespace Nodes

    Namespace Drivers

#Region "Derivate"
        Public Enum PORT_TYPE As Short
            PT_NONE
            PT_232
            PT_485
            PT_TCP
        End Enum
#End Region

        Public Delegate Sub d_NetDataReceived(ByVal sender As Object, ByVal e As NetDataReceivedEventArgs)
        Public Delegate Sub d_NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
    End Namespace

End Namespace
