' Declares the node activity states and connection states. No member has an explicit value, so
' each takes its position counting from zero; for example, CNN_STAT_CONNECTED_IDLE is 8.
Namespace Nodes

#Region "Node"
    Public Enum CNN_ACTIVITY As Short
        CNN_ACTIVITY_STOP
        CNN_ACTIVITY_WAIT
        CNN_ACTIVITY_START
    End Enum

    Public Enum CNN_STAT As Short
        CNN_STAT_NONE
        CNN_STAT_CONNECTING_TO_DEVICE
        CNN_STAT_WAIT_AFTER_SOCKET_ERROR
        CNN_STAT_WAIT_AFTER_CONNECTION_FAIL
        CNN_STAT_RECOVERING
        CNN_STAT_WAIT_AFTER_RECOVER
        CNN_STAT_CONNECTED
        CNN_STAT_CONNECTED_WAIT_FOR_IDLE
        CNN_STAT_CONNECTED_IDLE
    End Enum
#End Region

End Namespace
