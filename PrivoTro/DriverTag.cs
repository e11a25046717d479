using Peldedor.Galvalia;
using Peldedor.Galvalia.Enums;
using Peldedor.Galvalia.Variables;
using Peldedor.Galvalia.NetTrace;


/// <summary>
/// Trace tags for the LORROTEC1400 driver and its task.
/// </summary>
[EnumDesc("Tags in Smart1 Wired Driver Lib")]
[TraceTags()]
enum DriverTag
{
    [TagDesc("LORROTEC1400 Driver")]
    LORROTEC1400Driver,

    [TagDesc("LORROTEC1400 Task")]
    LORROTEC1400Task
}
