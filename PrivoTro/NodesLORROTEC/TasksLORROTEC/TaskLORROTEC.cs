/*
 * Wraps one LORROTEC command, built by TaskUtils.CommandTaskForAction from the action, in a Task
 * and names the task after that command.
 */
using System.Collections;

using CALRAVEL.Nodes.Tasks;


using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Devices;


namespace PrivoTro.NodesLORROTEC.TasksLORROTEC {
    public class TaskLORROTEC : Task {
        string _name = "";

        public TaskLORROTEC(TASK_ACTION action, Driver driver, Device device, Var var)
            : base(TaskUtils.CommandTaskForAction(action, driver, device, var, null)) {
        }


        public TaskLORROTEC(TASK_ACTION action, Driver driver, Device device, Var var, ArrayList args)
            : base(TaskUtils.CommandTaskForAction(action, driver, device, var, args)) {
        }

        public override string Name {
            get {
                // Filled on the first read and cached after that; if ToString returns an empty
                // string, it is computed again on each read.
                if (_name.Length == 0)
                    _name = base.Command.ToString();

                return _name;
            }
        }
    }
}
