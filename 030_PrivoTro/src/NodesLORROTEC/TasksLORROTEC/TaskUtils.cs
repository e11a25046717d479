using System;

using CALRAVEL.Nodes.Tasks;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Exceptions;
using System.Collections;


namespace PrivoTro.NodesLORROTEC.TasksLORROTEC {
    public class TaskUtils {
        /// <summary>
        /// WriteVar and PollVar create polling commands, and the read actions create non-polling
        /// ones. Any other action throws INVALID_ARG.
        /// </summary>
        public static TaskCommand CommandTaskForAction(TASK_ACTION action, Driver driver, Device device, Var var, ArrayList args) {
            TaskCommand cmd;

            switch (action) {
                case TASK_ACTION.WriteVar:
                case TASK_ACTION.PollVar:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, true);

                    break;

                case TASK_ACTION.ReadVar:
                case TASK_ACTION.ReadVars:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, false);

                    break;
                case TASK_ACTION.ReadBatchVars:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, false);
                    // Only ReadBatchVars reads args, which must then be non-null. The range is
                    // copied, so later changes to the caller's list do not reach the command.
                    cmd.Args.AddRange(args.GetRange(0, args.Count));    // copia l'elenco degli argomenti

                    break;


                default:
                    throw new CALRAVELException(CALRAVEL_ERR.INVALID_ARG, new string[] { "Task Action" });
            }

            cmd.Action = action;

            return cmd;
        }

    }
}
