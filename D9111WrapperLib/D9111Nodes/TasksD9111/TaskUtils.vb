Imports System.Collections.Generic
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Exceptions
Imports Peldedor.Adranon.Common.Attributes


Namespace D9111Nodes.TasksD9111

    Public Class TaskUtils

        Public Shared Function CommandTaskForAction(action As TASK_ACTION, driver As Driver, device As Device, var As Var, args As ArrayList) As TaskCommand
            Dim cmdTask As TaskCommand = Nothing

            Select Case action

                'Lecture de variable
                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                    cmdTask = New TaskCommandD9111Simple(driver, device, var, True)

                    'Ecriture de variable
                Case TASK_ACTION.TA_SET_VAR
                    cmdTask = New TaskCommandD9111Simple(driver, device, var, False)
                    ' The value to write travels in the arguments.
                    cmdTask.Args.AddRange(args.GetRange(0, args.Count))

                    'Tâche asynchrone : verrou qui attend une ou plusieurs variables
                Case TASK_ACTION.TA_NONE
                    ' A lock task also copies every element of args into the command's Args, so
                    ' args must not be Nothing for this action.
                    cmdTask = New TaskCommandD9111Simple(driver, device, var, False)

                    'Dans ce cas on ajoute les arguments
                    cmdTask.Args.AddRange(args.GetRange(0, args.Count))

                Case Else
                    Dim arrParam(0) As String
                    arrParam(0) = "Task Action"
                    ' Any other action raises CALRAVEL_ERR_PARAM_EMPTY with "Task Action" as its
                    ' parameter.
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_COMM_INVALID_ARGUMENT, arrParam)

            End Select

            ' cmdTask is always set here, since Case Else throws.
            cmdTask.Action = action
            Return cmdTask

        End Function

    End Class

End Namespace
