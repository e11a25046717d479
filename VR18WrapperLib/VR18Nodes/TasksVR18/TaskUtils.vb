' Maps a task action to the command object that carries it. Get and poll actions become read
' commands, set actions become write commands, and the action is stored on the command before it
' is returned. The args list is accepted but not passed on.
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Exceptions
Imports System.Collections

Namespace VR18Nodes.TasksVR18
    Public Class TaskUtils

        ''' <summary>
        ''' Reads get PollRequest True and writes False. Any other action throws a CALRAVELException
        ''' with code &amp;H800405EB and "Task Action".
        ''' </summary>
        Public Shared Function CommandTaskForAction(ByVal action As TASK_ACTION, _
                            ByVal driver As Driver, _
                            ByVal device As Device, _
                            ByVal [var] As Var, _
                            ByVal args As ArrayList) As TaskCommand
            Dim ts As TaskCommand

            Select Case (action)
                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                    ts = New TaskCommandVR18Simple(driver, device, [var], True)
                Case TASK_ACTION.TA_SET_VAR
                    ts = New TaskCommandVR18Simple(driver, device, [var], False)
                Case Else
                    ' Any other action fails here, before any command is created.
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, "Task Action")
            End Select

            ts.Action = action

            Return ts
        End Function

    End Class

End Namespace
