' Two Short-backed enumerations: device model codes with 0 as unknown, and origin codes with field
' 0 and file 1.
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars


Namespace PowerMeterNodes.PowerMeterDevices
Public Enum DEVICE_MODEL_POWERMETER As Short
    DM_UNKNOWN = 0

    DM_POWERMETER = 1
End Enum

Public Enum DEVICE_ORIGIN_POWERMETER As Short
    DO_FIELD = 0
    DO_FILE = 1
End Enum

End Namespace
