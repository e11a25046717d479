/*
 * Implements one analyser device type whose combustion readings are exposed as vars on a node.
 * Init fixes the model, origin and type fields, then CreateVars registers fourteen vars, real or
 * simulated depending on the net config, all with the driver's short protocol settings. A read of
 * a measurement var goes through ReadVar, which queues a TaskLORROTEC with TA_GET_VAR. When that
 * command reaches the device, NetRequest copies the var's own exception into the command, with no
 * exchange in that method. ReadTasksAreLinked tells the base class which pending reads belong
 * together and treats all measurement vars as one group, and every switch casts the var's EnumID
 * to VARS_LORROTEC, so that enum is the key shared by all these methods.
 */
using System;
using System.Collections;

using CALRAVEL.Exceptions;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Tasks;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Stream.Log;
using CALRAVEL.UserObjectsBase;

using Peldedor.Adranon.ValueTypes;
using Peldedor.Galvalia;
using Peldedor.Galvalia.NetTrace;
using CALRAVEL.Simulate;
using CALRAVEL.Nodes.Devices;
using Peldedor.Calcara.Threading.Tasks;
using CALRAVEL.Nodes.Tasks.Protocols;
using PrivoTro.NodesLORROTEC.TasksLORROTEC;



namespace PrivoTro.NodesLORROTEC.DevicesLORROTEC
{
    public class DeviceLORROTEC1400 : Device
    {
        /// <summary>
        /// Device kind, model text, model enum value and origin text are filled once in Init and
        /// are only returned by the read-only properties at the end of the class.
        /// </summary>
        private DEVICE_TYPE _deviceType;
        private string _deviceModel = null;
        private short _enumDeviceModel;
        private string _deviceOrigin;

        #region protected methods
        /// <summary>
        /// Two tasks are linked only when both are reads (TA_POLL_VAR or TA_GET_VAR) and they
        /// either target the same EnumID or both target one of the sixteen measurement values
        /// listed below. For example, O2 with CO gives true, SERIAL_NUMBER with SERIAL_NUMBER gives
        /// true through the equality test, and SERIAL_NUMBER with O2 gives false.
        /// </summary>
        protected override bool ReadTasksAreLinked(CALRAVEL.Nodes.Tasks.Task task1, CALRAVEL.Nodes.Tasks.Task task2)
        {
            // if both tasks has the same Var then they are linked tasks
            switch (task1.Command.Action)
            {
                case TASK_ACTION.TA_POLL_VAR:
                case TASK_ACTION.TA_GET_VAR:
                    switch (task2.Command.Action)
                    {
                        case TASK_ACTION.TA_POLL_VAR:
                        case TASK_ACTION.TA_GET_VAR:
                            // EnumID is cast straight to VARS_LORROTEC, so every var on this device
                            // must have been created with one of its enum values.
                            VARS_LORROTEC enumTask1 = (VARS_LORROTEC)task1.Command.Var.Address.EnumID;
                            VARS_LORROTEC enumTask2 = (VARS_LORROTEC)task2.Command.Var.Address.EnumID;
                            // Same EnumID is tested first so that vars outside the measurement
                            // group, such as the serial number, still link with themselves.
                            if (enumTask1 == enumTask2)
							{
								return true;  
							}
							// Both case lists must stay identical, since a value added to only one
							// of them would make the result depend on which task is passed first.
							switch (enumTask1)
							{
								case VARS_LORROTEC.VAR_FUEL:				
								case VARS_LORROTEC.VAR_UNITS:				
								case VARS_LORROTEC.VAR_NOx:					
								case VARS_LORROTEC.VAR_ROOM_TEMPERATURE:	
								case VARS_LORROTEC.VAR_O2:					
								case VARS_LORROTEC.VAR_HC:					
								case VARS_LORROTEC.VAR_CO:					
								case VARS_LORROTEC.VAR_SO2:					
								case VARS_LORROTEC.VAR_NO2:					
								case VARS_LORROTEC.VAR_NO:					
								case VARS_LORROTEC.VAR_DRAFT:				
								case VARS_LORROTEC.VAR_GAS_TEMPERATURE:	
								case VARS_LORROTEC.VAR_CO2:					
								case VARS_LORROTEC.VAR_LOSSES:			
								case VARS_LORROTEC.VAR_EXCESS_AIR:		
								case VARS_LORROTEC.VAR_EFFICIENCY:			
									switch (enumTask2)
									{
										case VARS_LORROTEC.VAR_FUEL:				
										case VARS_LORROTEC.VAR_UNITS:				
										case VARS_LORROTEC.VAR_NOx:					
										case VARS_LORROTEC.VAR_ROOM_TEMPERATURE:	
										case VARS_LORROTEC.VAR_O2:					
										case VARS_LORROTEC.VAR_HC:					
										case VARS_LORROTEC.VAR_CO:					
										case VARS_LORROTEC.VAR_SO2:					
										case VARS_LORROTEC.VAR_NO2:					
										case VARS_LORROTEC.VAR_NO:					
										case VARS_LORROTEC.VAR_DRAFT:				
										case VARS_LORROTEC.VAR_GAS_TEMPERATURE:	
										case VARS_LORROTEC.VAR_CO2:					
										case VARS_LORROTEC.VAR_LOSSES:			
										case VARS_LORROTEC.VAR_EXCESS_AIR:		
										case VARS_LORROTEC.VAR_EFFICIENCY:			
											return true;
										default:
											return false;
									}
 
								default:
									return false; 	
							}
						default:
							return false; 	
                    }
                // A first task that is not a poll or get never links, whatever the second task is,
                // and the same holds for a non-read second task.
                default:
                    return false; 	
            }
        }

        /// <summary>
        /// Only the sixteen measurement EnumIDs are accepted. Each call creates a new TaskLORROTEC
        /// with TA_GET_VAR, gives it the driver reached through _parent.Parent, queues it at normal
        /// priority and returns TaskAdd's async result. Any other EnumID, VAR_SERIAL_NUMBER
        /// included, throws ERR_INVALID_FIELD_VAL, and no task is queued.
        /// </summary>
        protected override TaskAsyncResult ReadVar(Var var, ArrayList args)
        {
            TaskLORROTEC task;
            TaskAsyncResult ret;

            VARS_LORROTEC enumVar = (VARS_LORROTEC)var.Address.EnumID;
            switch (enumVar)
            {
				case VARS_LORROTEC.VAR_FUEL:				
				case VARS_LORROTEC.VAR_UNITS:				
				case VARS_LORROTEC.VAR_NOx:					
				case VARS_LORROTEC.VAR_ROOM_TEMPERATURE:	
				case VARS_LORROTEC.VAR_O2:					
				case VARS_LORROTEC.VAR_HC:					
				case VARS_LORROTEC.VAR_CO:					
				case VARS_LORROTEC.VAR_SO2:					
				case VARS_LORROTEC.VAR_NO2:					
				case VARS_LORROTEC.VAR_NO:					
				case VARS_LORROTEC.VAR_DRAFT:				
				case VARS_LORROTEC.VAR_GAS_TEMPERATURE:	
				case VARS_LORROTEC.VAR_CO2:					
				case VARS_LORROTEC.VAR_LOSSES:				
				case VARS_LORROTEC.VAR_EXCESS_AIR:			
				case VARS_LORROTEC.VAR_EFFICIENCY:
                    // The args list given by the caller is passed on to the task unchanged.
                    task = new TaskLORROTEC(TASK_ACTION.TA_GET_VAR, _parent.Parent.Driver, this, var, args);
                    ret = TaskAdd(task, TASK_PRIORITY.TASK_PRIORITY_NORMAL);
                    break;
                default:
                    throw new CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, new string[]{ "ReadVar undefined Var"});
            }
            return ret;
        }
        protected override TaskAsyncResult WriteVar(Var var, ArrayList args)
        {
            return null;
        }
        protected override void VarIsChanged(Var var, VAR_CHANGED_REASON reason)
        {
        }
        /// <summary>
        /// Runs when a queued command reaches this device. For poll and get actions on a
        /// measurement var, it traces the var's full address and then sets the command's Exception
        /// to whatever the Var currently holds, so a var with a null exception leaves the command
        /// without an error. Any other action, or any other EnumID, throws ERR_INVALID_FIELD_VAL.
        /// </summary>
        protected override void NetRequest(TaskCommandEventArgs args)
        {
            // The cast expects the event args to carry the framework's TaskCommand; any other
            // command type throws InvalidCastException here.
            CALRAVEL.Nodes.Tasks.TaskCommand command = (CALRAVEL.Nodes.Tasks.TaskCommand)args.Command;
            
            switch (command.Action)
            {
                case TASK_ACTION.TA_POLL_VAR:
                case TASK_ACTION.TA_GET_VAR:
                    Tracer.Trace(DriverTag.LORROTEC1400Task, System.Diagnostics.TraceLevel.Info, "Reading var: {0}", new object[] {command.Var.Address.FullFriendlyAddress});
                    VARS_LORROTEC enumVar = (VARS_LORROTEC)command.Var.Address.EnumID;
					
                    switch (enumVar)
                    {
						case VARS_LORROTEC.VAR_FUEL:				
						case VARS_LORROTEC.VAR_UNITS:				
						case VARS_LORROTEC.VAR_NOx:				
						case VARS_LORROTEC.VAR_ROOM_TEMPERATURE:	
						case VARS_LORROTEC.VAR_O2:					
						case VARS_LORROTEC.VAR_HC:					
						case VARS_LORROTEC.VAR_CO:					
						case VARS_LORROTEC.VAR_SO2:				
						case VARS_LORROTEC.VAR_NO2:					
						case VARS_LORROTEC.VAR_NO:					
						case VARS_LORROTEC.VAR_DRAFT:				
						case VARS_LORROTEC.VAR_GAS_TEMPERATURE:	
						case VARS_LORROTEC.VAR_CO2:					
						case VARS_LORROTEC.VAR_LOSSES:				
						case VARS_LORROTEC.VAR_EXCESS_AIR:		
						case VARS_LORROTEC.VAR_EFFICIENCY:
                            // No value is read in this method; the command's outcome only mirrors
                            // the exception already stored on the var.
                            command.Exception = command.Var.Exception;
                            break;
                        default:
                            throw new CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, new string[]{ "undefined Var"});
                    }
                    break;

                default:
                    throw new CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, new string[]{ "undefined Action"});
            }
        }                
        #endregion

        #region propieties
        /// <summary>
        /// Each get builds a fresh fLORROTEC1400 window and initialises it with this device, so
        /// callers never share one window instance.
        /// </summary>
        protected override iDeviceWindow DeviceWindowInstance
        {
            get
            {
                // return the deviceWindow object (only to view)
	            iDeviceWindow p = (iDeviceWindow) new fLORROTEC1400();
	            p.Init(this);
				
				return p;
            }
        }
        #endregion

        #region public methods
        /// <summary>
        /// Registers fourteen vars in a fixed order: serial number, fuel, units, NOx, room
        /// temperature, O2, CO, NO, draft, gas temperature, CO2, losses, excess air and efficiency.
        /// Both branches give each var the same ID, EnumID, name and short protocol settings, and
        /// both turn datalogging off. They differ only in whether _vars.Add builds a plain Var or
        /// receives a ready SimVarAnalog.
        /// </summary>
        protected override void CreateVars(VarAddress TheVarAddress)
        {
            VarConfig varConfig;
            varConfig = new VarConfig();

            ProtocolConfig pcShort = this.Parent.Parent.Driver.DefaultShortOperation;
            ProtocolConfig pcLong  = this.Parent.Parent.Driver.DefaultLongOperation;

            // The branch follows the Simulating flag on the address's own net config.
            if (!TheVarAddress.NetConfig.Simulating)
            {
                varConfig.DataloggerSupported = false;
                // The single VarConfig is assigned to the shared address before any var is added,
                // so every var in this branch is created with DataloggerSupported false.
                TheVarAddress.VarConfig = varConfig;

                // TheVarAddress is one object rewritten before each Add, so ID and EnumID are both
                // set first so that the address describes the var being created at the moment of
                // the call.
                TheVarAddress.ID = VARS_LORROTEC.VAR_SERIAL_NUMBER.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_SERIAL_NUMBER;  
                // _vars.Add returns the var it creates, and the protocol settings and name are
                // then applied to that returned object.
                Var var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Serial Number";

                // ID holds the enum item's name as text, for example VAR_FUEL, while Name holds
                // the display text shown to users.
                TheVarAddress.ID = VARS_LORROTEC.VAR_FUEL.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_FUEL;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Fuel";

                TheVarAddress.ID = VARS_LORROTEC.VAR_UNITS.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_UNITS;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Units";
				
                TheVarAddress.ID = VARS_LORROTEC.VAR_NOx.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_NOx;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "NOx";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_ROOM_TEMPERATURE.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_ROOM_TEMPERATURE;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Room Temperature";
				
                TheVarAddress.ID = VARS_LORROTEC.VAR_O2.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_O2;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "O2";			

                // CO follows O2 here, while HC, SO2 and NO2, though listed in ReadTasksAreLinked
                // and ReadVar, get no var on this device.
                TheVarAddress.ID = VARS_LORROTEC.VAR_CO.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_CO;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "CO";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_NO.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_NO;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "NO";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_DRAFT.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_DRAFT;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Draft";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_GAS_TEMPERATURE.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_GAS_TEMPERATURE;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Gas Temperature";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_CO2.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_CO2;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "CO2";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_LOSSES.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_LOSSES;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Losses (qA)";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_EXCESS_AIR.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_EXCESS_AIR;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Excess Air (Lambda)";			

                TheVarAddress.ID = VARS_LORROTEC.VAR_EFFICIENCY.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_EFFICIENCY;  
                var = _vars.Add(this, TheVarAddress);
                var.ProtocolConfig.GetValuesFrom(pcShort);
                var.Name = "Efficiency (Eta)";			
            }
            else
            {
                varConfig.DataloggerSupported = false;
                TheVarAddress.VarConfig = varConfig;

                TheVarAddress.ID = VARS_LORROTEC.VAR_SERIAL_NUMBER.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_SERIAL_NUMBER;  
                // Each SimVarAnalog gets its protocol settings and name before it is handed to
                // _vars.Add, unlike the other branch, where the collection creates the var first.
                SimVarAnalog simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Serial Number";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_FUEL.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_FUEL;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Fuel";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_UNITS.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_UNITS;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Units";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_NOx.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_NOx;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "NOx";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_ROOM_TEMPERATURE.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_ROOM_TEMPERATURE;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Room Temperature";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_O2.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_O2;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "O2";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_CO.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_CO;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "CO";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_NO.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_NO;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "NO";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_DRAFT.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_DRAFT;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Draft";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_GAS_TEMPERATURE.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_GAS_TEMPERATURE;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Gas Temperature";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_CO2.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_CO2;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "CO2";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_LOSSES.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_LOSSES;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Losses (qA)";
                _vars.Add(simVar);

                TheVarAddress.ID = VARS_LORROTEC.VAR_EXCESS_AIR.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_EXCESS_AIR;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Excess Air (Lambda)";
                _vars.Add(simVar);

                // Keep this branch in step with the live one so that a simulated node and a live
                // node expose the same EnumIDs, IDs and names.
                TheVarAddress.ID = VARS_LORROTEC.VAR_EFFICIENCY.ToString();
                TheVarAddress.EnumID = (short)VARS_LORROTEC.VAR_EFFICIENCY;  
                simVar = new SimVarAnalog(this, TheVarAddress);
                simVar.ProtocolConfig.GetValuesFrom(pcShort);
                simVar.Name = "Efficiency (Eta)";
                _vars.Add(simVar);
            }
        }

        /// <summary>
        /// Fills the model, origin and type fields before calling InitBase, so the overriding
        /// properties already return them while base initialisation runs. The device name then gets
        /// the address appended, so a device at address 5 is named LORROTEC 1400 5.
        /// </summary>
        public override void Init(Devices TheParent, VarAddress TheVarAddress)
        {
            _deviceType = DEVICE_TYPE.DEVICE_TYPE_ANALOG;
            // EnumItemToString gives the text for DeviceModel, while the same enum item cast to
            // short is stored for EnumDeviceModel.
            _deviceModel = EnumsEx.Value.EnumItemToString(DEVICE_MODEL_LORROTEC.Model1400);
            _enumDeviceModel = (short)DEVICE_MODEL_LORROTEC.Model1400;
            _deviceOrigin = EnumsEx.Value.EnumItemToString(DEVICE_ORIGIN_LORROTEC.DO_FIELD);
            base.InitBase (TheParent, TheVarAddress);
            
            // add the address to the device name
            Name = "LORROTEC 1400 " + TheVarAddress.DeviceAddress;
        }
        #endregion

        #region protected methods
        protected override void Terminate()
        {
        }
        #endregion

        #region propieties
        public override bool Tracing
        {
            get
            {
                throw new Exception("The method or operation is not implemented.");
            }
            set
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }
        /// <summary>
        /// These overrides only return the fields set in Init, so before Init runs DeviceModel and
        /// DeviceOrigin are null.
        /// </summary>
        public override string DeviceModel
        {
            get
            {
                return _deviceModel;
            }
        }
        public override string DeviceOrigin
        {
            get
            {
                return _deviceOrigin;
            }
        }
        public override DEVICE_TYPE DeviceType
        {
            get
            {
                return _deviceType;
            }
        }
        public override short EnumDeviceModel
        {
            get
            {
                return _enumDeviceModel;
            }
        }
        #endregion
    }
}
