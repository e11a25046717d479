' Enumerations that describe a device of this library: its model, where its data comes from, and a
' flat numbering of every readable variable. VARS_VR18 lays its 132 values out in contiguous
' blocks. A variable's zero-based index inside its block is its value minus the block's first
' value.
Namespace VR18Nodes.VR18Devices

    ''' <summary>
    ''' Backed by Short. DM_UNKNOWN is 0, the value an unset field of this type holds.
    ''' </summary>
    Public Enum DEVICE_MODEL_VR18 As Short
        DM_UNKNOWN = 0
        DM_VR18 = 1
    End Enum

    ''' <summary>
    ''' Backed by Short. DO_FIELD is 0 and so is the default.
    ''' </summary>
    Public Enum DEVICE_ORIGIN_VR18 As Short
        DO_FIELD = 0
        DO_FILE = 1
    End Enum

    ''' <summary>
    ''' Blocks: 0..17 analog inputs, 18..35 math values, 36..71 digital inputs, 72..107 digital
    ''' outputs, 108..125 totalizers, 126..131 counters.
    ''' </summary>
    Public Enum VARS_VR18 As Short
        ''' <summary>
        ''' Values 0..35 equal the 0..35 range of VR18's ActValue property, analog inputs first and
        ''' math values second.
        ''' </summary>
        VAR_ANALOGINPUT_1 = 0
        VAR_ANALOGINPUT_2 = 1
        VAR_ANALOGINPUT_3 = 2
        VAR_ANALOGINPUT_4 = 3
        VAR_ANALOGINPUT_5 = 4
        VAR_ANALOGINPUT_6 = 5
        VAR_ANALOGINPUT_7 = 6
        VAR_ANALOGINPUT_8 = 7
        VAR_ANALOGINPUT_9 = 8
        VAR_ANALOGINPUT_10 = 9
        VAR_ANALOGINPUT_11 = 10
        VAR_ANALOGINPUT_12 = 11
        VAR_ANALOGINPUT_13 = 12
        VAR_ANALOGINPUT_14 = 13
        VAR_ANALOGINPUT_15 = 14
        VAR_ANALOGINPUT_16 = 15
        VAR_ANALOGINPUT_17 = 16
        VAR_ANALOGINPUT_18 = 17
        ''' <summary>
        ''' VAR_MATH_n = 17 + n, so subtracting 18 gives the 0..17 index that ReadMath takes.
        ''' </summary>
        VAR_MATH_1 = 18
        VAR_MATH_2 = 19
        VAR_MATH_3 = 20
        VAR_MATH_4 = 21
        VAR_MATH_5 = 22
        VAR_MATH_6 = 23
        VAR_MATH_7 = 24
        VAR_MATH_8 = 25
        VAR_MATH_9 = 26
        VAR_MATH_10 = 27
        VAR_MATH_11 = 28
        VAR_MATH_12 = 29
        VAR_MATH_13 = 30
        VAR_MATH_14 = 31
        VAR_MATH_15 = 32
        VAR_MATH_16 = 33
        VAR_MATH_17 = 34
        VAR_MATH_18 = 35
        ''' <summary>
        ''' VAR_DIGITALINPUT_n = 35 + n, so subtracting 36 gives the 0..35 index that DigitalInput
        ''' accepts.
        ''' </summary>
        VAR_DIGITALINPUT_1 = 36
        VAR_DIGITALINPUT_2 = 37
        VAR_DIGITALINPUT_3 = 38
        VAR_DIGITALINPUT_4 = 39
        VAR_DIGITALINPUT_5 = 40
        VAR_DIGITALINPUT_6 = 41
        VAR_DIGITALINPUT_7 = 42
        VAR_DIGITALINPUT_8 = 43
        VAR_DIGITALINPUT_9 = 44
        VAR_DIGITALINPUT_10 = 45
        VAR_DIGITALINPUT_11 = 46
        VAR_DIGITALINPUT_12 = 47
        VAR_DIGITALINPUT_13 = 48
        VAR_DIGITALINPUT_14 = 49
        VAR_DIGITALINPUT_15 = 50
        VAR_DIGITALINPUT_16 = 51
        VAR_DIGITALINPUT_17 = 52
        VAR_DIGITALINPUT_18 = 53
        VAR_DIGITALINPUT_19 = 54
        VAR_DIGITALINPUT_20 = 55
        VAR_DIGITALINPUT_21 = 56
        VAR_DIGITALINPUT_22 = 57
        VAR_DIGITALINPUT_23 = 58
        VAR_DIGITALINPUT_24 = 59
        VAR_DIGITALINPUT_25 = 60
        VAR_DIGITALINPUT_26 = 61
        VAR_DIGITALINPUT_27 = 62
        VAR_DIGITALINPUT_28 = 63
        VAR_DIGITALINPUT_29 = 64
        VAR_DIGITALINPUT_30 = 65
        VAR_DIGITALINPUT_31 = 66
        VAR_DIGITALINPUT_32 = 67
        VAR_DIGITALINPUT_33 = 68
        VAR_DIGITALINPUT_34 = 69
        VAR_DIGITALINPUT_35 = 70
        VAR_DIGITALINPUT_36 = 71
        ''' <summary>
        ''' Subtract 72 for the 0..35 index of DigitalOutput.
        ''' </summary>
        VAR_DIGITALOUTPUT_1 = 72
        VAR_DIGITALOUTPUT_2 = 73
        VAR_DIGITALOUTPUT_3 = 74
        VAR_DIGITALOUTPUT_4 = 75
        VAR_DIGITALOUTPUT_5 = 76
        VAR_DIGITALOUTPUT_6 = 77
        VAR_DIGITALOUTPUT_7 = 78
        VAR_DIGITALOUTPUT_8 = 79
        VAR_DIGITALOUTPUT_9 = 80
        VAR_DIGITALOUTPUT_10 = 81
        VAR_DIGITALOUTPUT_11 = 82
        VAR_DIGITALOUTPUT_12 = 83
        VAR_DIGITALOUTPUT_13 = 84
        VAR_DIGITALOUTPUT_14 = 85
        VAR_DIGITALOUTPUT_15 = 86
        VAR_DIGITALOUTPUT_16 = 87
        VAR_DIGITALOUTPUT_17 = 88
        VAR_DIGITALOUTPUT_18 = 89
        VAR_DIGITALOUTPUT_19 = 90
        VAR_DIGITALOUTPUT_20 = 91
        VAR_DIGITALOUTPUT_21 = 92
        VAR_DIGITALOUTPUT_22 = 93
        VAR_DIGITALOUTPUT_23 = 94
        VAR_DIGITALOUTPUT_24 = 95
        VAR_DIGITALOUTPUT_25 = 96
        VAR_DIGITALOUTPUT_26 = 97
        VAR_DIGITALOUTPUT_27 = 98
        VAR_DIGITALOUTPUT_28 = 99
        VAR_DIGITALOUTPUT_29 = 100
        VAR_DIGITALOUTPUT_30 = 101
        VAR_DIGITALOUTPUT_31 = 102
        VAR_DIGITALOUTPUT_32 = 103
        VAR_DIGITALOUTPUT_33 = 104
        VAR_DIGITALOUTPUT_34 = 105
        VAR_DIGITALOUTPUT_35 = 106
        VAR_DIGITALOUTPUT_36 = 107
        ''' <summary>
        ''' Subtract 108 for the 0..17 index of TotalizerValue.
        ''' </summary>
        VAR_TOTALIZER_1 = 108
        VAR_TOTALIZER_2 = 109
        VAR_TOTALIZER_3 = 110
        VAR_TOTALIZER_4 = 111
        VAR_TOTALIZER_5 = 112
        VAR_TOTALIZER_6 = 113
        VAR_TOTALIZER_7 = 114
        VAR_TOTALIZER_8 = 115
        VAR_TOTALIZER_9 = 116
        VAR_TOTALIZER_10 = 117
        VAR_TOTALIZER_11 = 118
        VAR_TOTALIZER_12 = 119
        VAR_TOTALIZER_13 = 120
        VAR_TOTALIZER_14 = 121
        VAR_TOTALIZER_15 = 122
        VAR_TOTALIZER_16 = 123
        VAR_TOTALIZER_17 = 124
        VAR_TOTALIZER_18 = 125
        ''' <summary>
        ''' Subtract 126 for the 0..5 index of CounterValue.
        ''' </summary>
        VAR_COUNTER_1 = 126
        VAR_COUNTER_2 = 127
        VAR_COUNTER_3 = 128
        VAR_COUNTER_4 = 129
        VAR_COUNTER_5 = 130
        VAR_COUNTER_6 = 131
    End Enum

End Namespace
