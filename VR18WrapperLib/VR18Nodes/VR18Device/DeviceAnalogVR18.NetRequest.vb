' Answers poll and get requests for this device's variables by working out which of three groups
' the requested variable belongs to: analog and math values, digital inputs and outputs, or
' counters and totalizers. For that group it sends one driver read and copies the returned array
' into a fixed range of variable slots: 0 to 35, 36 to 107 or 108 to 131. The read helpers all go
' through SimpleReadRequest, which loads the command with the group's first variable ID and its
' protocol settings, calls the driver, and then reads the result from the command's first return
' argument. So asking for any one variable refreshes every slot in its group. Any other action or
' variable raises a not-implemented CALRAVELException. The properties expose fixed device facts
' and the tracing flag.
Imports CALRAVEL
Imports CALRAVEL.Server.CWS
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports Peldedor.Calcara
Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Tasks
Imports CALRAVEL.Exceptions
Imports System


Imports Peldedor.Galvalia.NetTrace
Namespace VR18Nodes.VR18Device

Partial Public Class DeviceAnalogVR18
    Inherits Device

#Region "NetRequest"

    ''' <summary>
    ''' Entry point for a task command sent to this device. It runs synchronously: the driver read
    ''' and all slot updates finish before it returns, and errors are thrown to the caller rather
    ''' than caught here.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)

        ' This command object is reused for the driver call, so after this method runs its
        ' ProtocolConfig and Args hold the group read's settings, not the ones the caller set.
        Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand = args.Command
        ' Only the two read actions are served, and both take the same path. A get and a poll for
        ' the same variable read and store exactly the same data.
        Select Case cmd.Action
            Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_GET_VAR

                ' Dispatch is on the address's EnumID alone. Each Case lists every ID of a group,
                ' and all IDs in a group lead to the same bulk read.
                Select Case cmd.Var.Address.EnumID

                    ' Analog and math group: 18 analog inputs and 18 math channels share one read
                    ' that returns 36 Single values. For example, a poll of VAR_ANALOGINPUT_7 or
                    ' VAR_MATH_2 both refresh slots 0 through 35 together.
                    Case VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_2, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_4, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_6, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_7, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_8, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_9, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_10, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_11, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_12, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_13, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_14, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_15, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_16, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_17, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_18, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_2, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_4, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_6, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_7, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_8, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_9, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_10, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_11, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_12, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_13, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_14, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_15, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_16, _
                             VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_17, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_MATH_18

                        Dim fLock As Boolean = cmd.Action = TASK_ACTION.TA_GET_VAR
                        Dim inputs As Single() = Nothing
                        ' Fills inputs with the driver's array. It needs at least 36 entries.
                        ' Unlike the other two groups there is no trace loop first, so a shorter
                        ' array throws IndexOutOfRangeException partway through the calls below,
                        ' after the earlier slots have already been updated.
                        ReadAnalogs(cmd, inputs)
                        ' Slot k takes inputs(k) for k from 0 to 35. The slot order is the
                        ' device's variable order, so it must match the order in which the driver
                        ' packs the array.
                        SetVarValueByNetRequest(0, inputs(0))
                        SetVarValueByNetRequest(1, inputs(1))
                        SetVarValueByNetRequest(2, inputs(2))
                        SetVarValueByNetRequest(3, inputs(3))
                        SetVarValueByNetRequest(4, inputs(4))
                        SetVarValueByNetRequest(5, inputs(5))
                        SetVarValueByNetRequest(6, inputs(6))
                        SetVarValueByNetRequest(7, inputs(7))
                        SetVarValueByNetRequest(8, inputs(8))
                        SetVarValueByNetRequest(9, inputs(9))
                        SetVarValueByNetRequest(10, inputs(10))
                        SetVarValueByNetRequest(11, inputs(11))
                        SetVarValueByNetRequest(12, inputs(12))
                        SetVarValueByNetRequest(13, inputs(13))
                        SetVarValueByNetRequest(14, inputs(14))
                        SetVarValueByNetRequest(15, inputs(15))
                        SetVarValueByNetRequest(16, inputs(16))
                        SetVarValueByNetRequest(17, inputs(17))

                        ' Second half of the 36-value analog block, slots 18 to 35, filled from
                        ' array positions 18 to 35.
                        SetVarValueByNetRequest(18, inputs(18))
                        SetVarValueByNetRequest(19, inputs(19))
                        SetVarValueByNetRequest(20, inputs(20))
                        SetVarValueByNetRequest(21, inputs(21))
                        SetVarValueByNetRequest(22, inputs(22))
                        SetVarValueByNetRequest(23, inputs(23))
                        SetVarValueByNetRequest(24, inputs(24))
                        SetVarValueByNetRequest(25, inputs(25))
                        SetVarValueByNetRequest(26, inputs(26))
                        SetVarValueByNetRequest(27, inputs(27))
                        SetVarValueByNetRequest(28, inputs(28))
                        SetVarValueByNetRequest(29, inputs(29))
                        SetVarValueByNetRequest(30, inputs(30))
                        SetVarValueByNetRequest(31, inputs(31))
                        SetVarValueByNetRequest(32, inputs(32))
                        SetVarValueByNetRequest(33, inputs(33))
                        SetVarValueByNetRequest(34, inputs(34))
                        SetVarValueByNetRequest(35, inputs(35))

                    ' Digital group: 36 inputs and 36 outputs are read together as one array of 72
                    ' UInt16 values. Requesting any one of them refreshes all 72 slots.
                    Case VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_2, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_4, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_6, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_7, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_8, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_9, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_10, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_11, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_12, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_13, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_14, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_15, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_16, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_17, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_18, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_19, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_20, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_21, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_22, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_23, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_24, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_25, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_26, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_27, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_28, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_29, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_30, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_31, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_32, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_33, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_34, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_35, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_36, _
                     VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_2, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_4, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_6, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_7, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_8, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_9, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_10, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_11, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_12, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_13, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_14, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_15, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_16, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_17, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_18, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_19, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_20, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_21, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_22, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_23, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_24, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_25, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_26, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_27, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_28, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_29, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_30, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_31, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_32, _
                    VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_33, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_34, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_35, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALOUTPUT_36

                        Dim lockflag As Boolean = cmd.Action = TASK_ACTION.TA_GET_VAR
                        Dim inputs As UInt16() = Nothing
                        ' ReadDigitals traces all 72 entries before returning. An array shorter
                        ' than 72 therefore fails inside that loop, before any slot below is
                        ' written.
                        ReadDigitals(cmd, inputs)
                        ' Digital slots are offset by 36: slot 36+k takes inputs(k). For example,
                        ' inputs(0) goes to slot 36 and inputs(71) to slot 107.
                        SetVarValueByNetRequest(36, inputs(0))
                        SetVarValueByNetRequest(37, inputs(1))
                        SetVarValueByNetRequest(38, inputs(2))
                        SetVarValueByNetRequest(39, inputs(3))
                        SetVarValueByNetRequest(40, inputs(4))
                        SetVarValueByNetRequest(41, inputs(5))
                        SetVarValueByNetRequest(42, inputs(6))
                        SetVarValueByNetRequest(43, inputs(7))
                        SetVarValueByNetRequest(44, inputs(8))
                        SetVarValueByNetRequest(45, inputs(9))
                        SetVarValueByNetRequest(46, inputs(10))
                        SetVarValueByNetRequest(47, inputs(11))
                        SetVarValueByNetRequest(48, inputs(12))
                        SetVarValueByNetRequest(49, inputs(13))
                        SetVarValueByNetRequest(50, inputs(14))
                        SetVarValueByNetRequest(51, inputs(15))
                        SetVarValueByNetRequest(52, inputs(16))
                        SetVarValueByNetRequest(53, inputs(17))

                        SetVarValueByNetRequest(54, inputs(18))
                        SetVarValueByNetRequest(55, inputs(19))
                        SetVarValueByNetRequest(56, inputs(20))
                        SetVarValueByNetRequest(57, inputs(21))
                        SetVarValueByNetRequest(58, inputs(22))
                        SetVarValueByNetRequest(59, inputs(23))
                        SetVarValueByNetRequest(60, inputs(24))
                        SetVarValueByNetRequest(61, inputs(25))
                        SetVarValueByNetRequest(62, inputs(26))
                        SetVarValueByNetRequest(63, inputs(27))
                        SetVarValueByNetRequest(64, inputs(28))
                        SetVarValueByNetRequest(65, inputs(29))
                        SetVarValueByNetRequest(66, inputs(30))
                        SetVarValueByNetRequest(67, inputs(31))
                        SetVarValueByNetRequest(68, inputs(32))
                        SetVarValueByNetRequest(69, inputs(33))
                        SetVarValueByNetRequest(70, inputs(34))
                        SetVarValueByNetRequest(71, inputs(35))

                        ' Positions 36 to 71 of the digital array, written to slots 72 to 107,
                        ' continue the same 36+k mapping.
                        SetVarValueByNetRequest(72, inputs(36))
                        SetVarValueByNetRequest(73, inputs(37))
                        SetVarValueByNetRequest(74, inputs(38))
                        SetVarValueByNetRequest(75, inputs(39))
                        SetVarValueByNetRequest(76, inputs(40))
                        SetVarValueByNetRequest(77, inputs(41))
                        SetVarValueByNetRequest(78, inputs(42))
                        SetVarValueByNetRequest(79, inputs(43))
                        SetVarValueByNetRequest(80, inputs(44))
                        SetVarValueByNetRequest(81, inputs(45))
                        SetVarValueByNetRequest(82, inputs(46))
                        SetVarValueByNetRequest(83, inputs(47))
                        SetVarValueByNetRequest(84, inputs(48))
                        SetVarValueByNetRequest(85, inputs(49))
                        SetVarValueByNetRequest(86, inputs(50))
                        SetVarValueByNetRequest(87, inputs(51))
                        SetVarValueByNetRequest(88, inputs(52))
                        SetVarValueByNetRequest(89, inputs(53))

                        SetVarValueByNetRequest(90, inputs(54))
                        SetVarValueByNetRequest(91, inputs(55))
                        SetVarValueByNetRequest(92, inputs(56))
                        SetVarValueByNetRequest(93, inputs(57))
                        SetVarValueByNetRequest(94, inputs(58))
                        SetVarValueByNetRequest(95, inputs(59))
                        SetVarValueByNetRequest(96, inputs(60))
                        SetVarValueByNetRequest(97, inputs(61))
                        SetVarValueByNetRequest(98, inputs(62))
                        SetVarValueByNetRequest(99, inputs(63))
                        SetVarValueByNetRequest(100, inputs(64))
                        SetVarValueByNetRequest(101, inputs(65))
                        SetVarValueByNetRequest(102, inputs(66))
                        SetVarValueByNetRequest(103, inputs(67))
                        SetVarValueByNetRequest(104, inputs(68))
                        SetVarValueByNetRequest(105, inputs(69))
                        SetVarValueByNetRequest(106, inputs(70))
                        SetVarValueByNetRequest(107, inputs(71))

                    ' Counter and totalizer group: 6 counters and 18 totalizers, 24 IDs in all,
                    ' served by one read that returns Single values.
                    Case VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_2, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_4, _
                        VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_COUNTER_6, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_1, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_2, _
                        VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_3, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_4, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_5, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_6, _
                        VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_7, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_8, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_9, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_10, _
                        VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_11, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_12, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_13, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_14, _
                        VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_15, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_16, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_17, VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_18
                        Dim lockflag As Boolean = cmd.Action = TASK_ACTION.TA_GET_VAR
                        Dim inputs As Single() = Nothing
                        ' ReadTotAndCount traces entries 0 to 17 before returning. An array with
                        ' fewer than 18 entries fails there, while one with 18 to 23 entries
                        ' passes the trace and then fails at the first missing index below.
                        ReadTotAndCount(cmd, inputs)
                        ' Offset 108: slot 108+k takes inputs(k) for k from 0 to 23. For example,
                        ' inputs(23) lands in slot 131, the last slot this method writes.
                        SetVarValueByNetRequest(108, inputs(0))
                        SetVarValueByNetRequest(109, inputs(1))
                        SetVarValueByNetRequest(110, inputs(2))
                        SetVarValueByNetRequest(111, inputs(3))
                        SetVarValueByNetRequest(112, inputs(4))
                        SetVarValueByNetRequest(113, inputs(5))
                        SetVarValueByNetRequest(114, inputs(6))
                        SetVarValueByNetRequest(115, inputs(7))
                        SetVarValueByNetRequest(116, inputs(8))
                        SetVarValueByNetRequest(117, inputs(9))
                        SetVarValueByNetRequest(118, inputs(10))
                        SetVarValueByNetRequest(119, inputs(11))
                        SetVarValueByNetRequest(120, inputs(12))
                        SetVarValueByNetRequest(121, inputs(13))
                        SetVarValueByNetRequest(122, inputs(14))
                        SetVarValueByNetRequest(123, inputs(15))
                        SetVarValueByNetRequest(124, inputs(16))
                        SetVarValueByNetRequest(125, inputs(17))

                        SetVarValueByNetRequest(126, inputs(18))
                        SetVarValueByNetRequest(127, inputs(19))
                        SetVarValueByNetRequest(128, inputs(20))
                        SetVarValueByNetRequest(129, inputs(21))
                        SetVarValueByNetRequest(130, inputs(22))
                        SetVarValueByNetRequest(131, inputs(23))

                    ' Any ID outside the three groups is rejected before any driver call, so no
                    ' slot changes and the command's Args and ProtocolConfig stay as they were.
                    Case Else
                        Throw New CALRAVELException(CALRAVEL_ERR.ERR_NOT_IMPLEMENTED, New String() {"undefined Var"})

                End Select

            Case Else
                ' Any action other than a poll or a get is rejected here without touching the
                ' driver or the variables.
                Throw New CALRAVELException(CALRAVEL_ERR.ERR_NOT_IMPLEMENTED, New String() {"undefined Action"})

        End Select
    End Sub

#End Region

#Region " Interface "

    ''' <summary>
    ''' Reads the analog and math block. The variable ID passed to the driver is always
    ''' VAR_ANALOGINPUT_1, whichever variable in the group was requested. The result is handed back
    ''' through the ByRef parameter, which the caller passes in as Nothing.
    ''' </summary>
    Private Sub ReadAnalogs(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs As Single())
        SimpleReadRequest(VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_ANALOGINPUT_1, cmd)
        ' Reads the first return argument straight after the driver call, so this relies on the
        ' driver having filled RtnArgs by the time DriverRequest returns. Nothing checks its type
        ' or length here.
        Dim agRes As Single() = cmd.RtnArgs(0)
        inputs = agRes
    End Sub
    ''' <summary>
    ''' Reads the counter and totalizer block using VAR_TOTALIZER_1 as the request ID, then logs
    ''' part of the result before handing the array back.
    ''' </summary>
    Private Sub ReadTotAndCount(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs As Single())
        SimpleReadRequest(VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_TOTALIZER_1, cmd)
        Dim agRes As Single() = cmd.RtnArgs(0)
        inputs = agRes
        ' Logs only the first 18 entries, numbered from 1 in the message. For example, a value of
        ' 12.5 in inputs(4) is logged as "Totalizer 5" with 12.5 as the argument. This runs
        ' whatever the Tracing property is set to.
        For k As Integer = 0 To 17
            Tracer.Trace(t.Vr18TotAndCount, TraceLevel.Info, "Totalizer " & k + 1 & ": {0}", inputs(k))
        Next
    End Sub
    ''' <summary>
    ''' Reads the 72-value digital block with VAR_DIGITALINPUT_1 as the request ID. It uses UInt16
    ''' rather than Single, so the driver's first return argument must be a UInt16 array for the
    ''' assignment below to succeed.
    ''' </summary>
    Private Sub ReadDigitals(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs As UInt16())
        SimpleReadRequest(VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18.VAR_DIGITALINPUT_1, cmd)
        Dim agRes As UInt16() = cmd.RtnArgs(0)
        inputs = agRes
        ' Logs every one of the 72 entries, numbered 1 to 72, again regardless of the Tracing
        ' property. Because of this loop, the whole array is checked for length before the caller
        ' writes any slot.
        For k As Integer = 0 To 71
            Tracer.Trace(t.Vr18Digital36InOut, TraceLevel.Info, "Digital value " & k + 1 & ": {0}", inputs(k))
        Next

    End Sub
    ''' <summary>
    ''' Shared request builder. It prepares the command for a single-ID read and hands it to the
    ''' driver. It is Protected, so other parts of this class can send the same kind of read.
    ''' </summary>
    Protected Sub SimpleReadRequest(ByVal varID As VR18WrapperLib.VR18Nodes.VR18Devices.VARS_VR18, ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand)
        ' Takes the protocol settings from the group's first variable in _vars, replacing whatever
        ' the command held. ItemFromID must find varID, or this line fails before any request is
        ' sent.
        cmd.ProtocolConfig = _vars.ItemFromID(varID).ProtocolConfig
        ' Clears earlier arguments so the driver receives exactly one argument: the variable ID
        ' added next.
        cmd.Args.Clear()
        cmd.Args.Add(varID)
        ' Wraps the same command in fresh event args for the driver. The result comes back inside
        ' cmd itself, and the callers read it from RtnArgs(0).
        cmd.DriverRequest(New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd))
    End Sub
#End Region

#Region " Properties "


    ''' <summary>
    ''' Always returns Nothing, so this device type supplies no device window to callers of this
    ''' property.
    ''' </summary>
    Protected Overrides ReadOnly Property DeviceWindowInstance() As iDeviceWindow
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Read and write pass-through to m_bTracing. The trace loops in the read helpers above do not
    ''' consult it.
    ''' </summary>
    Public Overrides Property Tracing() As Boolean
        Get
            Return m_bTracing
        End Get
        Set(ByVal value As Boolean)
            m_bTracing = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed as the analog device type, even though this class also serves digital, counter and
    ''' totalizer variables.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceType() As CALRAVEL.Nodes.Devices.DEVICE_TYPE
        Get
            Return DEVICE_TYPE.DEVICE_TYPE_ANALOG
        End Get
    End Property
    ''' <summary>
    ''' Returns the _DeviceModel field as stored; this getter does no formatting or checking of it.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceModel() As String
        Get
            Return _DeviceModel
        End Get
    End Property

    ''' <summary>
    ''' Returns the _DeviceOrigin field as stored, with no change.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceOrigin() As String
        Get
            Return _DeviceOrigin
        End Get
    End Property

    ''' <summary>
    ''' Numeric model code as a Short, taken directly from _enumDeviceModel.
    ''' </summary>
    Public Overrides ReadOnly Property EnumDeviceModel() As Short
        Get
            Return Me._enumDeviceModel
        End Get
    End Property
#End Region


End Class
End Namespace
