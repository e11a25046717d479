/*
 * Adds nothing to TaskCommand: its one constructor passes driver, device, var and the polling flag
 * straight to the base constructor.
 */
using CALRAVEL.Exceptions;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Nodes.Tasks;



namespace PrivoTro.NodesLORROTEC.TasksLORROTEC {
    public class TaskCommandLORROTECSimple : TaskCommand {

        public TaskCommandLORROTECSimple(Driver driver, Device device, Var var, bool pollRequest)
            : base(driver, device, var, pollRequest) {
        }
        
    }
}
