' Defines the Short-based enumerations shared by the Smart1 wired driver: where a device record
' comes from, which hardware model it is, and the identifiers of the variables a device exposes.
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Galvalia.NetTrace
Imports Peldedor.Calcara.Resources


Namespace NodesSmart1Wired.DevicesSM1W

    ''' <summary>
    ''' DO_FIELD is 0 and DO_FILE is 1 by implicit numbering.
    ''' </summary>
    Public Enum DEVICE_ORIGIN_SM1W As Short
        DO_FIELD = 0
        DO_FILE
    End Enum

    ''' <summary>
    ''' DM_UNKNOWN is 0, the default value of any field of this type that is never set.
    ''' </summary>
    Public Enum DEVICE_MODEL_SM1W As Short
        DM_UNKNOWN = 0
        DM_ANALOG_PROBE
        DM_DIGITAL_7_IN
        DM_RELE
        DM_PT100DL
        DM_METEODL
        DM_URT
        DM_URT_DL
    End Enum


    ''' <summary>
    ''' The form looks up variables by strings such as "VAR_DL_TIME" and "VAR_MEAN_INTERVAL_SECS",
    ''' which match member names here.
    ''' </summary>
    Public Enum VARS_SM1W As Short
        VAR_NONE = 0
        VAR_SERIAL_NUMBER
        VAR_FIRMWARE_VERSION
        VAR_TEMPERATURE
        VAR_INPUTBYTE
        VAR_INPUTBIT_1
        VAR_INPUTBIT_2
        VAR_INPUTBIT_3
        VAR_INPUTBIT_4
        VAR_INPUTBIT_5
        VAR_INPUTBIT_6
        VAR_INPUTBIT_7
        VAR_PACCHETTI_RICEVUTI
        VAR_PACCHETTI_NON_CONSECUTIVI
        VAR_OLD_PROGRESSIVO
        VAR_IS_FIRST_TIME
        VAR_DL_TIME
        VAR_DL_TRIGGERTIME
        VAR_DL_ROLLOVER
        VAR_DL_ROLLOVERCOUNT
        VAR_DL_EEPROM_LASTADDR
        VAR_DL_EEPROM
        VAR_DL_RESET_EEPROM
        VAR_RELE_1
        VAR_RELE_2
        VAR_RELE_1_MONOSTABLE
        VAR_RELE_2_MONOSTABLE
        VAR_RELE_1_MONOSTABLE_TIME
        VAR_RELE_2_MONOSTABLE_TIME
        ''' <summary>
        ''' The explicit 30 leaves 29 unassigned after VAR_RELE_2_MONOSTABLE_TIME (28), and the
        ''' members after it continue from 30, so VAR_MODEL is 42.
        ''' </summary>
        VAR_METEO_TEMPERATURE = 30
        VAR_METEO_RELATIVE_HUMIDITY
        VAR_METEO_DEWPOINT
        VAR_METEO_OW_WIND_DIRECTION
        VAR_METEO_OW_WIND_SPEED
        VAR_METEO_CSDX_PRESSURE
        VAR_METEO_LAST_RAIN_FALLEN
        VAR_URT_TEMPERATURE
        VAR_URT_RELATIVE_HUMIDITY
        VAR_URT_DEWPOINT
        VAR_URT_HEATHER_STATUS
        VAR_MEAN_INTERVAL_SECS
        VAR_MODEL
    End Enum

End Namespace
