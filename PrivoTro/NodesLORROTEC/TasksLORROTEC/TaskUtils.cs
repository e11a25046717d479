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
        /// Set and poll actions create polling commands, and the read actions create non-polling
        /// ones. Any other action throws ERR_INVALID_FIELD_VAL.
        /// </summary>
        public static TaskCommand CommandTaskForAction(TASK_ACTION action, Driver driver, Device device, Var var, ArrayList args) {
            TaskCommand cmd;

            switch (action) {
                case TASK_ACTION.TA_SET_VAR:
                case TASK_ACTION.TA_POLL_VAR:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, true);

                    break;

                case TASK_ACTION.TA_GET_VAR:
                case TASK_ACTION.TA_GET_VAR_DL:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, false);

                    break;
                case TASK_ACTION.TA_NONE:
                    cmd = new TaskCommandLORROTECSimple(driver, device, var, false);
                    // Only TA_NONE (the batch read) reads args, which must then be non-null. The range is
                    // copied, so later changes to the caller's list do not reach the command.
                    cmd.Args.AddRange(args.GetRange(0, args.Count));    // copia l'elenco degli argomenti

                    break;


                default:
                    throw new CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, new string[] { "Task Action" });
            }

            cmd.Action = action;

            return cmd;
        }

    }
}
