Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Exceptions

Namespace PowerMeterNodes.TasksPowerMeter
Public Class TaskUtils

    ''' <summary>
    ''' Convenience method to quickly create a TaskCommand object for the specified action.
    ''' </summary>
    Public Shared Function CommandTaskForAction(ByVal action As TASK_ACTION, _
                    ByVal driver As Driver, ByVal device As Device, _
                    ByVal var As Var, ByVal args As ArrayList) As TaskCommand

        Dim tmp As TaskCommand

        ' Only reads and TA_SET_VAR are accepted. Any other action throws ERR_INVALID_FIELD_VAL before
        ' a command exists.
        Select Case action
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                tmp = New TaskCommandPowerMeterSimple(driver, device, var, True)

            Case TASK_ACTION.TA_SET_VAR
                tmp = New TaskCommandPowerMeterSimple(driver, device, var, False)

            Case Else
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "Task Action")
        End Select


        ' The constructor does not take the action, so it has to be set here.
        tmp.Action = action
        Return tmp
    End Function
End Class

End Namespace
