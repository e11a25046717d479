/*
 * Runs a network node for LORROTEC devices. Init rejects configs that allow idle, then hands the
 * base class a LORROTEC driver, a LORROTEC device collection and, only when simulating, a
 * simulator. PollDevices queues poll tasks for stale monitored vars. TaskExecuted traces each
 * finished task and passes failures that carry an exception to the default error handling. Any
 * exception raised during that handling is stored on the command, the task is removed, and the
 * exception is rethrown as a CALRAVELException.
 */
using System;

using System.Diagnostics;
using System.Net.Sockets;
using System.Threading;

using CALRAVEL.Exceptions;
using CALRAVEL.Nodes;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Vars;

using CALRAVEL.UserObjectsBase;

using Peldedor.Adranon.ValueTypes;

using Peldedor.Galvalia;
using Peldedor.Galvalia.NetTrace;
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Simulate;
using CALRAVEL.Nodes.Tasks;
using Peldedor.Calcara;
using Peldedor.Calcara.Threading;
using Peldedor.Calcara.Threading.Tasks;
using CALRAVEL.UserObjectsBase.Net;
using PrivoTro;
using PrivoTro.NodesLORROTEC.DriversLORROTEC;
using PrivoTro.NodesLORROTEC.DevicesLORROTEC;
using PrivoTro.NodesLORROTEC.TasksLORROTEC;

namespace PrivoTro.NodesLORROTEC
{
    public class NodeLORROTEC : Node
    {
        /// <summary>
        /// Backing field for Tracing; the node only stores this flag and returns it.
        /// </summary>
        private bool _bTracing = false;
        #region propiedades
		public override bool Tracing
		{
			set
			{
				_bTracing = value;
			}
			get
			{
				return _bTracing;
			}
        }
        #endregion

        #region metodos privados
        protected override void NodeOnline(bool online)
        {
           if(!_netConfig.Simulating)
           {
           }
        }
        /// <summary>
        /// A device is polled only if it is monitored and is either connected or net monitoring is
        /// off. Within such a device, a var gets a TA_POLL_VAR task only when it is monitored on
        /// change, its polled value is old and no read is already requested.
        /// </summary>
        protected override void PollDevices()
        {
            foreach (Device device in Devices)
			{
				if (device.Monitor && (device.Connected || !_netConfig.Monitor.MonitorNet))
				{
					// read all monitored vars in device
					foreach (Var var in device.Vars)
					{
						if (var.VarMon == VAR_MON.VM_CHANGED  &&	// only monitor yes variables
							var.PolledValueIsOld                &&	// old polled value
							!var.ReadRequested)						// var not readen
						{
							TaskLORROTEC t = new TaskLORROTEC(TASK_ACTION.TA_POLL_VAR, Driver, device, var);
							TaskAdd(t, TASK_PRIORITY.TASK_PRIORITY_NORMAL);
						}
                    }
				}
			}
        }
		/// <summary>
		/// A failed command that has no exception is neither traced nor sent to
		/// ProcessDefaultTaskError. Any exception from tracing or error handling is wrapped as a
		/// CALRAVELException before the finally block handles it.
		/// </summary>
		protected override void TaskExecuted(CALRAVEL.Nodes.Tasks.TaskExecution te)
        {
            CALRAVELException taskException = null;
            TaskLORROTEC t = (TaskLORROTEC)te.Task;
            try
            {
                if (t.Command.Success)
                {
                   	Tracer.Trace(DriverTag.LORROTEC1400Task, System.Diagnostics.TraceLevel.Info, "Task executed: {0} - Result: success", new object[] {t.Name});
                }
                else if (t.Command.Exception != null)
                {
                    Tracer.Trace(DriverTag.LORROTEC1400Task, System.Diagnostics.TraceLevel.Info, "Task executed: {0} - Result: {1} - {2}", new object[] {t.Name,
                                                          					t.Command.Success,
						                                                  	t.Command.Exception.Message});
                                                              
                    // process error
                    ProcessDefaultTaskError(te);
                }
            }
            catch (CALRAVELException ex)
            {
                taskException = ex;
            }
            catch (Exception ex)
            {
                taskException = new CALRAVELException(ex);
            }
            finally
            {
                if (taskException != null)
				{
					Tracer.Trace(DriverTag.LORROTEC1400Task, TraceLevel.Error, _name + ": " + taskException.Message);
					if (t != null)
					{
						t.Command.Exception = taskException;
						// delete without calling Execute() again
						TaskRemove(te);
					}
					throw new CALRAVELException(taskException);
				}
             }
        }
        #endregion

        #region metodos publicos
		/// <summary>
		/// ValidateNetConfig returns its error instead of throwing it, so Init throws that error
		/// here before InitBase and the node is never initialised with an idle-enabled config.
		/// </summary>
		public override void Init(Nodes TheParent, NetConfig TheNetConfig)
		{
			CALRAVELException nodeException;
			nodeException = Globals.ValidateNetConfig(TheNetConfig);
			if (nodeException != null)
			{
				throw nodeException;
			}
	 
			InitBase(TheParent, TheNetConfig, new DriverLORROTEC(), new DevicesLORROTEC.DevicesLORROTEC(), TheNetConfig.Simulating?  new SimulatorLORROTEC(): null);
		}
        #endregion

        #region metodos protegidos
		protected override void Terminate()
		{
        }
        #endregion
    }
}
