/*
 * Keeps a node's LORROTEC devices. Add returns the device already stored at an address, or builds
 * a new one from the address's model string, initialises it and stores it. Init only hands the
 * parent to InitBase.
 */
using System;

using CALRAVEL.Exceptions;
using CALRAVEL.VarUtils;
using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Tasks;

using Peldedor.Adranon.ValueTypes;


namespace PrivoTro.NodesLORROTEC.DevicesLORROTEC {
    public class DevicesLORROTEC : Devices {

        #region Public Overridings
        /// <summary>
        /// Only Model1400 yields a device; any other parsed model, DM_UNKNOWN included, throws
        /// ERR_UNSUPPORTED_DEVICE. Init runs before base.Add, so the collection never holds a
        /// device that was not initialised.
        /// </summary>
        public override Device Add(VarAddress TheVarAddress) {
            Device device = null;

            if (base.Contains(TheVarAddress.DeviceAddress))
                return this[TheVarAddress.DeviceAddress];

            DEVICE_MODEL_LORROTEC dev_model = DEVICE_MODEL_LORROTEC.DM_UNKNOWN;

            dev_model = (DEVICE_MODEL_LORROTEC)EnumsEx.Value.StringToEnumItem(TheVarAddress.DeviceModel, dev_model);

            switch (dev_model) {
                case (DEVICE_MODEL_LORROTEC.Model1400):
                    device = new DeviceLORROTEC1400();

                    break;

                default:
                    throw new CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_DEVICE);
            }

            device.Init(this, TheVarAddress);
            base.Add(device);
            
            return device;
        }

        public override void Init(CALRAVEL.Nodes.Node TheParent) {
            this.InitBase(TheParent);
        }
        #endregion
    }
}
