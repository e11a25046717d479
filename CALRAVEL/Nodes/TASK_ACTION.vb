' Lists task actions. TA_NONE is zero, so an uninitialised action means no action.
Namespace Nodes

    Namespace Tasks

        Public Enum TASK_ACTION As Short
            TA_NONE
            TA_GET_VAR
            TA_POLL_VAR
            TA_GET_VAR_DL
            TA_POLL_VAR_DL
            TA_SET_VAR
            TA_GET_DEVICELIST
        End Enum

    End Namespace

End Namespace
