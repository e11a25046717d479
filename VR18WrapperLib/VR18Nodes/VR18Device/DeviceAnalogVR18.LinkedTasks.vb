' Decides whether two read tasks on a VR18 analog device count as linked, by overriding the Device
' hook for that decision in this part of the class. Both tasks must carry a TA_GET_VAR or
' TA_POLL_VAR action; only then are their variable IDs read. The IDs link when they are equal or
' when both fall in the same fixed group. There are three groups: analog inputs with math
' channels, digital inputs with digital outputs, and totalizers with counters. Every other
' combination ends in the single False at the bottom.
Imports CALRAVEL.Nodes.Tasks
Imports VR18WrapperLib.VR18Nodes.VR18Devices
Namespace VR18Nodes.VR18Device
Partial Public Class DeviceAnalogVR18
    Inherits CALRAVEL.Nodes.Devices.Device


    ''' <summary>
    ''' Returns True only for two read actions whose variables are equal or share a group, and False
    ''' otherwise. The result does not depend on argument order, because the action test and each
    ''' group's two lists name the same members. Both tasks and their Command must be non-null,
    ''' since Action is read from each before any check.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(task1 As Task, task2 As Task) As Boolean
        ' Only task1's action is captured here; task2's action is read inline by the inner Select,
        ' so both actions are tested before either variable address is touched.
        Dim action1 = task1.Command.Action
        Select Case action1
            ' Either action may pair with either action, so TA_GET_VAR on one task and
            ' TA_POLL_VAR on the other still link. Any other action on either task
            ' gives False.
            Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                ' Var and Address are dereferenced only below this point, so tasks with other
                ' actions never need a variable attached.
                Select Case task2.Command.Action

                    Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR

                        ' Both IDs are converted to VARS_VR18 so they can be matched against the
                        ' named group members below. An ID that equals no listed member can still
                        ' link, but only through the equality test that follows.
                        Dim idBuffer1 = CType(task1.Command.Var.Address.EnumID, VARS_VR18)
                        Dim idBuffer2 = CType(task2.Command.Var.Address.EnumID, VARS_VR18)

                        ' Equality is tested before any group, so identical IDs link even when
                        ' they belong to none of the three groups. For example, VAR_DIGITALINPUT_4
                        ' against itself returns here without reaching the group lists.
                        If idBuffer1 = idBuffer2 Then Return True

                        ' VB Select Case does not fall through. If idBuffer1 matches a group but
                        ' idBuffer2 is outside it, the inner Select finds nothing, control leaves
                        ' every Select, and the function reaches the final Return False.
                        Select Case idBuffer1

                            ' Group one pairs analog inputs 1 to 18 with math channels 1 to 18.
                            ' For example, GET_VAR on VAR_ANALOGINPUT_3 and POLL_VAR on VAR_MATH_7
                            ' return True.
                            Case VARS_VR18.VAR_ANALOGINPUT_1, VARS_VR18.VAR_ANALOGINPUT_2, VARS_VR18.VAR_ANALOGINPUT_3, VARS_VR18.VAR_ANALOGINPUT_4,
                                VARS_VR18.VAR_ANALOGINPUT_5, VARS_VR18.VAR_ANALOGINPUT_6, VARS_VR18.VAR_ANALOGINPUT_7, VARS_VR18.VAR_ANALOGINPUT_8, VARS_VR18.VAR_ANALOGINPUT_9,
                                VARS_VR18.VAR_ANALOGINPUT_10, VARS_VR18.VAR_ANALOGINPUT_11, VARS_VR18.VAR_ANALOGINPUT_12, VARS_VR18.VAR_ANALOGINPUT_13,
                                VARS_VR18.VAR_ANALOGINPUT_14, VARS_VR18.VAR_ANALOGINPUT_15, VARS_VR18.VAR_ANALOGINPUT_16, VARS_VR18.VAR_ANALOGINPUT_17,
                                VARS_VR18.VAR_ANALOGINPUT_18, VARS_VR18.VAR_MATH_1, VARS_VR18.VAR_MATH_2, VARS_VR18.VAR_MATH_3, VARS_VR18.VAR_MATH_4,
                                VARS_VR18.VAR_MATH_5, VARS_VR18.VAR_MATH_6, VARS_VR18.VAR_MATH_7, VARS_VR18.VAR_MATH_8, VARS_VR18.VAR_MATH_9,
                                VARS_VR18.VAR_MATH_10, VARS_VR18.VAR_MATH_11, VARS_VR18.VAR_MATH_12,
                                VARS_VR18.VAR_MATH_13, VARS_VR18.VAR_MATH_14, VARS_VR18.VAR_MATH_15,
                                VARS_VR18.VAR_MATH_16, VARS_VR18.VAR_MATH_17, VARS_VR18.VAR_MATH_18
                                ' This list must stay identical to the one above. Adding a member
                                ' to only one side would make the answer change when task1 and
                                ' task2 are swapped.
                                Select Case idBuffer2
                                    Case VARS_VR18.VAR_ANALOGINPUT_1, VARS_VR18.VAR_ANALOGINPUT_2, VARS_VR18.VAR_ANALOGINPUT_3, VARS_VR18.VAR_ANALOGINPUT_4,
                                VARS_VR18.VAR_ANALOGINPUT_5, VARS_VR18.VAR_ANALOGINPUT_6, VARS_VR18.VAR_ANALOGINPUT_7, VARS_VR18.VAR_ANALOGINPUT_8, VARS_VR18.VAR_ANALOGINPUT_9,
                                VARS_VR18.VAR_ANALOGINPUT_10, VARS_VR18.VAR_ANALOGINPUT_11, VARS_VR18.VAR_ANALOGINPUT_12, VARS_VR18.VAR_ANALOGINPUT_13,
                                VARS_VR18.VAR_ANALOGINPUT_14, VARS_VR18.VAR_ANALOGINPUT_15,
                                VARS_VR18.VAR_ANALOGINPUT_16, VARS_VR18.VAR_ANALOGINPUT_17, VARS_VR18.VAR_ANALOGINPUT_18, VARS_VR18.VAR_MATH_1, VARS_VR18.VAR_MATH_2,
                                VARS_VR18.VAR_MATH_3, VARS_VR18.VAR_MATH_4, VARS_VR18.VAR_MATH_5, VARS_VR18.VAR_MATH_6, VARS_VR18.VAR_MATH_7, VARS_VR18.VAR_MATH_8,
                                VARS_VR18.VAR_MATH_9, VARS_VR18.VAR_MATH_10, VARS_VR18.VAR_MATH_11, VARS_VR18.VAR_MATH_12,
                                VARS_VR18.VAR_MATH_13, VARS_VR18.VAR_MATH_14, VARS_VR18.VAR_MATH_15,
                                VARS_VR18.VAR_MATH_16, VARS_VR18.VAR_MATH_17, VARS_VR18.VAR_MATH_18
                                        Return True
                                End Select
                            ' Group two holds digital inputs 1 to 36 together with digital outputs
                            ' 1 to 36, so an input and an output read can link. For example,
                            ' VAR_DIGITALOUTPUT_12 and VAR_DIGITALINPUT_30 return True, while
                            ' VAR_DIGITALINPUT_5 with VAR_ANALOGINPUT_5 matches no inner case and
                            ' yields False.
                            Case VARS_VR18.VAR_DIGITALINPUT_1, VARS_VR18.VAR_DIGITALINPUT_2, VARS_VR18.VAR_DIGITALINPUT_3, VARS_VR18.VAR_DIGITALINPUT_4, VARS_VR18.VAR_DIGITALINPUT_5,
                                VARS_VR18.VAR_DIGITALINPUT_6, VARS_VR18.VAR_DIGITALINPUT_7, VARS_VR18.VAR_DIGITALINPUT_8, VARS_VR18.VAR_DIGITALINPUT_9, VARS_VR18.VAR_DIGITALINPUT_10,
                                VARS_VR18.VAR_DIGITALINPUT_11, VARS_VR18.VAR_DIGITALINPUT_12, VARS_VR18.VAR_DIGITALINPUT_13, VARS_VR18.VAR_DIGITALINPUT_14, VARS_VR18.VAR_DIGITALINPUT_15,
                                VARS_VR18.VAR_DIGITALINPUT_16, VARS_VR18.VAR_DIGITALINPUT_17, VARS_VR18.VAR_DIGITALINPUT_18, VARS_VR18.VAR_DIGITALINPUT_19, VARS_VR18.VAR_DIGITALINPUT_20,
                                VARS_VR18.VAR_DIGITALINPUT_21, VARS_VR18.VAR_DIGITALINPUT_22, VARS_VR18.VAR_DIGITALINPUT_23, VARS_VR18.VAR_DIGITALINPUT_24, VARS_VR18.VAR_DIGITALINPUT_25,
                                VARS_VR18.VAR_DIGITALINPUT_26, VARS_VR18.VAR_DIGITALINPUT_27, VARS_VR18.VAR_DIGITALINPUT_28, VARS_VR18.VAR_DIGITALINPUT_29, VARS_VR18.VAR_DIGITALINPUT_30,
                                VARS_VR18.VAR_DIGITALINPUT_31, VARS_VR18.VAR_DIGITALINPUT_32, VARS_VR18.VAR_DIGITALINPUT_33, VARS_VR18.VAR_DIGITALINPUT_34, VARS_VR18.VAR_DIGITALINPUT_35,
                                VARS_VR18.VAR_DIGITALINPUT_36, VARS_VR18.VAR_DIGITALOUTPUT_1, VARS_VR18.VAR_DIGITALOUTPUT_2, VARS_VR18.VAR_DIGITALOUTPUT_3, VARS_VR18.VAR_DIGITALOUTPUT_4, VARS_VR18.VAR_DIGITALOUTPUT_5,
                                VARS_VR18.VAR_DIGITALOUTPUT_6, VARS_VR18.VAR_DIGITALOUTPUT_7, VARS_VR18.VAR_DIGITALOUTPUT_8, VARS_VR18.VAR_DIGITALOUTPUT_9, VARS_VR18.VAR_DIGITALOUTPUT_10,
                                VARS_VR18.VAR_DIGITALOUTPUT_11, VARS_VR18.VAR_DIGITALOUTPUT_12, VARS_VR18.VAR_DIGITALOUTPUT_13, VARS_VR18.VAR_DIGITALOUTPUT_14, VARS_VR18.VAR_DIGITALOUTPUT_15,
                                VARS_VR18.VAR_DIGITALOUTPUT_16, VARS_VR18.VAR_DIGITALOUTPUT_17, VARS_VR18.VAR_DIGITALOUTPUT_18, VARS_VR18.VAR_DIGITALOUTPUT_19, VARS_VR18.VAR_DIGITALOUTPUT_20,
                                VARS_VR18.VAR_DIGITALOUTPUT_21, VARS_VR18.VAR_DIGITALOUTPUT_22, VARS_VR18.VAR_DIGITALOUTPUT_23, VARS_VR18.VAR_DIGITALOUTPUT_24, VARS_VR18.VAR_DIGITALOUTPUT_25,
                                VARS_VR18.VAR_DIGITALOUTPUT_26, VARS_VR18.VAR_DIGITALOUTPUT_27, VARS_VR18.VAR_DIGITALOUTPUT_28, VARS_VR18.VAR_DIGITALOUTPUT_29, VARS_VR18.VAR_DIGITALOUTPUT_30,
                                VARS_VR18.VAR_DIGITALOUTPUT_31, VARS_VR18.VAR_DIGITALOUTPUT_32, VARS_VR18.VAR_DIGITALOUTPUT_33, VARS_VR18.VAR_DIGITALOUTPUT_34, VARS_VR18.VAR_DIGITALOUTPUT_35,
                                VARS_VR18.VAR_DIGITALOUTPUT_36
                                    ' This list mirrors the outer digital list member for member;
                                    ' the symmetry rule from the analog group applies here as
                                    ' well.
                                    Select Case idBuffer2
                                        Case VARS_VR18.VAR_DIGITALINPUT_1, VARS_VR18.VAR_DIGITALINPUT_2, VARS_VR18.VAR_DIGITALINPUT_3, VARS_VR18.VAR_DIGITALINPUT_4, VARS_VR18.VAR_DIGITALINPUT_5,
                                VARS_VR18.VAR_DIGITALINPUT_6, VARS_VR18.VAR_DIGITALINPUT_7, VARS_VR18.VAR_DIGITALINPUT_8, VARS_VR18.VAR_DIGITALINPUT_9, VARS_VR18.VAR_DIGITALINPUT_10,
                                VARS_VR18.VAR_DIGITALINPUT_11, VARS_VR18.VAR_DIGITALINPUT_12, VARS_VR18.VAR_DIGITALINPUT_13, VARS_VR18.VAR_DIGITALINPUT_14, VARS_VR18.VAR_DIGITALINPUT_15,
                                VARS_VR18.VAR_DIGITALINPUT_16, VARS_VR18.VAR_DIGITALINPUT_17, VARS_VR18.VAR_DIGITALINPUT_18, VARS_VR18.VAR_DIGITALINPUT_19, VARS_VR18.VAR_DIGITALINPUT_20,
                                VARS_VR18.VAR_DIGITALINPUT_21, VARS_VR18.VAR_DIGITALINPUT_22, VARS_VR18.VAR_DIGITALINPUT_23, VARS_VR18.VAR_DIGITALINPUT_24, VARS_VR18.VAR_DIGITALINPUT_25,
                                VARS_VR18.VAR_DIGITALINPUT_26, VARS_VR18.VAR_DIGITALINPUT_27, VARS_VR18.VAR_DIGITALINPUT_28, VARS_VR18.VAR_DIGITALINPUT_29, VARS_VR18.VAR_DIGITALINPUT_30,
                                VARS_VR18.VAR_DIGITALINPUT_31, VARS_VR18.VAR_DIGITALINPUT_32, VARS_VR18.VAR_DIGITALINPUT_33, VARS_VR18.VAR_DIGITALINPUT_34, VARS_VR18.VAR_DIGITALINPUT_35,
                                VARS_VR18.VAR_DIGITALINPUT_36, VARS_VR18.VAR_DIGITALOUTPUT_1, VARS_VR18.VAR_DIGITALOUTPUT_2, VARS_VR18.VAR_DIGITALOUTPUT_3, VARS_VR18.VAR_DIGITALOUTPUT_4, VARS_VR18.VAR_DIGITALOUTPUT_5,
                                VARS_VR18.VAR_DIGITALOUTPUT_6, VARS_VR18.VAR_DIGITALOUTPUT_7, VARS_VR18.VAR_DIGITALOUTPUT_8, VARS_VR18.VAR_DIGITALOUTPUT_9, VARS_VR18.VAR_DIGITALOUTPUT_10,
                                VARS_VR18.VAR_DIGITALOUTPUT_11, VARS_VR18.VAR_DIGITALOUTPUT_12, VARS_VR18.VAR_DIGITALOUTPUT_13, VARS_VR18.VAR_DIGITALOUTPUT_14, VARS_VR18.VAR_DIGITALOUTPUT_15,
                                VARS_VR18.VAR_DIGITALOUTPUT_16, VARS_VR18.VAR_DIGITALOUTPUT_17, VARS_VR18.VAR_DIGITALOUTPUT_18, VARS_VR18.VAR_DIGITALOUTPUT_19, VARS_VR18.VAR_DIGITALOUTPUT_20,
                                VARS_VR18.VAR_DIGITALOUTPUT_21, VARS_VR18.VAR_DIGITALOUTPUT_22, VARS_VR18.VAR_DIGITALOUTPUT_23, VARS_VR18.VAR_DIGITALOUTPUT_24, VARS_VR18.VAR_DIGITALOUTPUT_25,
                                VARS_VR18.VAR_DIGITALOUTPUT_26, VARS_VR18.VAR_DIGITALOUTPUT_27, VARS_VR18.VAR_DIGITALOUTPUT_28, VARS_VR18.VAR_DIGITALOUTPUT_29, VARS_VR18.VAR_DIGITALOUTPUT_30,
                                VARS_VR18.VAR_DIGITALOUTPUT_31, VARS_VR18.VAR_DIGITALOUTPUT_32, VARS_VR18.VAR_DIGITALOUTPUT_33, VARS_VR18.VAR_DIGITALOUTPUT_34, VARS_VR18.VAR_DIGITALOUTPUT_35,
                                VARS_VR18.VAR_DIGITALOUTPUT_36
                                            Return True
                                    End Select

                            ' Group three joins totalizers 1 to 18 with counters 1 to 6; the
                            ' counter range is shorter than the totalizer range. For example,
                            ' VAR_TOTALIZER_2 with VAR_COUNTER_6 returns True, but a totalizer
                            ' paired with any math or digital variable does not.
                            Case VARS_VR18.VAR_TOTALIZER_1, VARS_VR18.VAR_TOTALIZER_2, VARS_VR18.VAR_TOTALIZER_3, VARS_VR18.VAR_TOTALIZER_4, VARS_VR18.VAR_TOTALIZER_5,
                                  VARS_VR18.VAR_TOTALIZER_6, VARS_VR18.VAR_TOTALIZER_7, VARS_VR18.VAR_TOTALIZER_8, VARS_VR18.VAR_TOTALIZER_9, VARS_VR18.VAR_TOTALIZER_10,
                                  VARS_VR18.VAR_TOTALIZER_11, VARS_VR18.VAR_TOTALIZER_12, VARS_VR18.VAR_TOTALIZER_13, VARS_VR18.VAR_TOTALIZER_14,
                                  VARS_VR18.VAR_TOTALIZER_15, VARS_VR18.VAR_TOTALIZER_16, VARS_VR18.VAR_TOTALIZER_17, VARS_VR18.VAR_TOTALIZER_18,
                                  VARS_VR18.VAR_COUNTER_1, VARS_VR18.VAR_COUNTER_2, VARS_VR18.VAR_COUNTER_3,
                                  VARS_VR18.VAR_COUNTER_4, VARS_VR18.VAR_COUNTER_5, VARS_VR18.VAR_COUNTER_6
                                ' As in the other groups, this inner list repeats the outer one
                                ' exactly, so a new totalizer or counter member has to be added in
                                ' both places.
                                Select Case idBuffer2
                                    Case VARS_VR18.VAR_TOTALIZER_1, VARS_VR18.VAR_TOTALIZER_2, VARS_VR18.VAR_TOTALIZER_3, VARS_VR18.VAR_TOTALIZER_4, VARS_VR18.VAR_TOTALIZER_5,
                                      VARS_VR18.VAR_TOTALIZER_6, VARS_VR18.VAR_TOTALIZER_7, VARS_VR18.VAR_TOTALIZER_8, VARS_VR18.VAR_TOTALIZER_9, VARS_VR18.VAR_TOTALIZER_10,
                                      VARS_VR18.VAR_TOTALIZER_11, VARS_VR18.VAR_TOTALIZER_12, VARS_VR18.VAR_TOTALIZER_13, VARS_VR18.VAR_TOTALIZER_14,
                                      VARS_VR18.VAR_TOTALIZER_15, VARS_VR18.VAR_TOTALIZER_16, VARS_VR18.VAR_TOTALIZER_17, VARS_VR18.VAR_TOTALIZER_18,
                                      VARS_VR18.VAR_COUNTER_1, VARS_VR18.VAR_COUNTER_2, VARS_VR18.VAR_COUNTER_3,
                                      VARS_VR18.VAR_COUNTER_4, VARS_VR18.VAR_COUNTER_5, VARS_VR18.VAR_COUNTER_6
                                        Return True
                                End Select
                        End Select

                End Select
        End Select
        ' This is the only False exit. It is reached when either action is not a read, or when the
        ' IDs differ and no group holds both. An ID outside all three groups, such as one that
        ' only links by equality, also lands here when paired with anything else.
        Return False
    End Function


End Class
End Namespace
