using CALRAVEL.Nodes.Vars;
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Simulate;
using CALRAVEL.Exceptions;

using Peldedor.Galvalia;
using Peldedor.Galvalia.NetTrace;



namespace PrivoTro {
    /// <summary>
    /// Simulated analog variable for the LORROTEC1400. It adds nothing to SimVarAnalog.
    /// </summary>
    public class SimVarLORROTEC1400 : SimVarAnalog {
        internal SimVarLORROTEC1400(Device TheParent, VarAddress TheVarAddress)
            : base(TheParent, TheVarAddress) {

        }
    }
}
