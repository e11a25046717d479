' Declares 16-bit enumerations that classify a device by model and by data origin, and number its
' variables contiguously.
Namespace D9111Nodes.D9111Devices
    Public Enum DEVICE_MODEL_D9111 As Short
        ''' <summary>
        ''' Zero is the default for an unset Short, so an unassigned model reads as unknown.
        ''' </summary>
        DM_UNKNOWN = 0
        DM_D9111 = 1
    End Enum


    Public Enum DEVICE_ORIGIN_D9111 As Short
        DO_FIELD = 0
        DO_FILE = 1
    End Enum

    Public Enum VARS_D9111 As Short
        ''' <summary>
        ''' Values run from 0 to 31 in four groups of eight, so value modulo 8 plus one gives the
        ''' channel suffix; for example, 19 gives 4.
        ''' </summary>
        VAR_ANALOGINPUT_H_1 = 0
        VAR_ANALOGINPUT_H_2 = 1
        VAR_ANALOGINPUT_H_3 = 2
        VAR_ANALOGINPUT_H_4 = 3
        VAR_ANALOGINPUT_H_5 = 4
        VAR_ANALOGINPUT_H_6 = 5
        VAR_ANALOGINPUT_H_7 = 6
        VAR_ANALOGINPUT_H_8 = 7
        VAR_ANALOGINPUT_L_1 = 8
        VAR_ANALOGINPUT_L_2 = 9
        VAR_ANALOGINPUT_L_3 = 10
        VAR_ANALOGINPUT_L_4 = 11
        VAR_ANALOGINPUT_L_5 = 12
        VAR_ANALOGINPUT_L_6 = 13
        VAR_ANALOGINPUT_L_7 = 14
        VAR_ANALOGINPUT_L_8 = 15
        VAR_DIGITALINPUT_1 = 16
        VAR_DIGITALINPUT_2 = 17
        VAR_DIGITALINPUT_3 = 18
        VAR_DIGITALINPUT_4 = 19
        VAR_DIGITALINPUT_5 = 20
        VAR_DIGITALINPUT_6 = 21
        VAR_DIGITALINPUT_7 = 22
        VAR_DIGITALINPUT_8 = 23
        VAR_DIGITALOUTPUT_1 = 24
        VAR_DIGITALOUTPUT_2 = 25
        VAR_DIGITALOUTPUT_3 = 26
        VAR_DIGITALOUTPUT_4 = 27
        VAR_DIGITALOUTPUT_5 = 28
        VAR_DIGITALOUTPUT_6 = 29
        VAR_DIGITALOUTPUT_7 = 30
        VAR_DIGITALOUTPUT_8 = 31
        ''' <summary>
        ''' This is the only member outside the eight-value groups.
        ''' </summary>
        VAR_RESET = 32
    End Enum

End Namespace
