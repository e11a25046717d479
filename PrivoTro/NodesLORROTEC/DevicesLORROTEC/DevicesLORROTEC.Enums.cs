/*
 * Enumerations for LORROTEC devices: the known device models, whether data comes from the field or
 * from a file, and the variables a device reports, each starting from a zero-valued default
 * member.
 */
using Peldedor.Galvalia;
using Peldedor.Galvalia.Enums;
using Peldedor.Galvalia.Variables;

using CALRAVEL;

using CALRAVEL.Nodes;
using CALRAVEL.Nodes.Drivers;
using CALRAVEL.Nodes.Drivers.Serial;
using CALRAVEL.Nodes.Drivers.Net.TCP.Client;

using Peldedor.Calcara;
using Peldedor.Calcara.DriversEx;

using Peldedor.Galvalia.NetTrace;

namespace PrivoTro.NodesLORROTEC.DevicesLORROTEC
{
    public enum DEVICE_MODEL_LORROTEC
    {
        DM_UNKNOWN = 0,
        Model1400
    };

    public enum DEVICE_ORIGIN_LORROTEC
    {
        DO_FIELD = 0,
        DO_FILE
    };

    // Variables
    public enum VARS_LORROTEC
    {
        /// <summary>
        /// VAR_NONE is 0, so a default value means no variable; later members number upward
        /// implicitly, e.g. VAR_SERIAL_NUMBER is 1 and VAR_EFFICIENCY is 17, so inserting or
        /// reordering members changes their values.
        /// </summary>
        VAR_NONE = 0,
        VAR_SERIAL_NUMBER,
        VAR_FUEL,
        VAR_UNITS,
        VAR_NOx,
        VAR_ROOM_TEMPERATURE,
        VAR_O2,
        VAR_HC,
        VAR_CO,
        VAR_SO2,
        VAR_NO2,
        VAR_NO,
        VAR_DRAFT,
        VAR_GAS_TEMPERATURE,
        VAR_CO2,
        VAR_LOSSES,
        VAR_EXCESS_AIR,
        VAR_EFFICIENCY        
    };
}
