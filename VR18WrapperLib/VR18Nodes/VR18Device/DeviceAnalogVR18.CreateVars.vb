Imports Peldedor.Calcara
Imports CALRAVEL
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports VR18WrapperLib.VR18Nodes.VR18Devices

Namespace VR18Nodes.VR18Device
    Partial Public Class DeviceAnalogVR18
        Inherits Device

        ''' <summary>
        ''' Builds the full channel list for this device on every call. There are 18 analog inputs,
        ''' 18 math channels, 36 digital inputs, 36 digital outputs, 18 totalizers and 6 counters,
        ''' so 18 + 18 + 36 + 36 + 18 + 6 = 132 vars per branch. Both branches create the same
        ''' EnumIDs in the same order, so code that finds a channel by EnumID or by position in
        ''' _vars sees the same layout whether or not the net is simulating. A channel added to or
        ''' removed from one branch must get the same change, at the same position, in the other
        ''' branch.
        ''' </summary>
        Protected Overrides Sub CreateVars(ByVal TheVarAddress As VarAddress)

            ' A single VarConfig instance serves every channel. It is assigned to
            ' TheVarAddress.VarConfig once per branch and never replaced below, so all 132 vars
            ' are built from an address that carries this same object. A channel that needs its
            ' own settings, for example datalogger support, needs its own VarConfig assigned
            ' before its Add; changing theConfig alone would affect every channel built after that
            ' point.
            Dim theConfig As New VarConfig
            ' newVar is assigned only in the real branch. It holds the var that the latest Add
            ' returned, so each GetValuesFrom call that follows acts on the channel just created.
            ' The simulation branch keeps its created vars in its own local variables instead.
            Dim newVar As Var

            ' Both defaults are read once from the grandparent's driver, before the branch, so
            ' every channel gets its settings from the same two ProtocolConfig objects. This
            ' requires Parent and Parent.Parent to be set before CreateVars runs; a missing parent
            ' fails here, before any var is created, and leaves _vars unchanged by this call.
            Dim defaultShortOperation, defaultLongOperation As ProtocolConfig
            ' The With block evaluates Parent.Parent.Driver once, so both defaults come from the
            ' same driver object. If Parent, Parent.Parent or Driver is Nothing, this line raises
            ' a NullReferenceException before either branch starts.
            With Parent.Parent.Driver
                ' Every GetValuesFrom call in both branches takes this one object. Any value it
                ' holds when CreateVars runs therefore reaches all 132 channels alike, whatever
                ' their kind.
                defaultShortOperation = .DefaultShortOperation
                defaultLongOperation = .DefaultLongOperation
            End With
            ' The real branch lets the collection build each var from the address through
            ' _vars.Add(Me, address). The simulation branch constructs SimVarAnalog or
            ' SimVarDigital objects itself and hands them to the other Add overload. A net that is
            ' not simulating never gets simulated vars, and a simulating net never gets vars
            ' created through _vars.Add(Me, address).
            If TheVarAddress.NetConfig.Simulating = False Then
                ' Datalogger support is switched off for every channel of this device, because
                ' this is the only VarConfig used. Set it before any Add so that no var is built
                ' from a config that still holds its default value.
                theConfig.DataloggerSupported = False
                ' The address object carries the shared config into every Add call below. Only ID
                ' and EnumID change from one channel to the next.
                TheVarAddress.VarConfig = theConfig
                ' TheVarAddress is one object reused for every channel. ID and EnumID are
                ' overwritten before each Add, so both must be set for a channel before its Add;
                ' skipping either line would give the new var the previous channel's identity. ID
                ' is the enum member's name, so VAR_ANALOGINPUT_1.ToString yields
                ' "VAR_ANALOGINPUT_1". Keep ID and EnumID naming the same member.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_1.ToString
                ' Analog input 1 is the first var this call adds, in either branch. Its simulated
                ' counterpart below carries the same ID string and EnumID.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_1

                ' The collection creates the var from the current state of the address and returns
                ' it. The protocol settings are applied to the returned var afterwards, so they
                ' belong to the var object rather than to the address.
                newVar = _vars.Add(Me, TheVarAddress)
                ' Every real channel takes its protocol values from the driver's short operation.
                ' This has to follow the Add, because in this branch the var exists only once Add
                ' has returned it.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Same pattern for each remaining analog input: set both identity fields, add,
                ' then apply the short-operation defaults.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_2.ToString
                ' For analog input N, the var is the Nth one this call adds. Analog input 2 is
                ' therefore the 2nd, and analog input 18 will be the 18th.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_2

                ' newVar now points to the analog input 2 var. The analog input 1 var stays in
                ' _vars but is no longer reachable through newVar, and this method does not touch
                ' it again.
                newVar = _vars.Add(Me, TheVarAddress)
                ' This line must stay below the Add. Placed above it, newVar would still hold
                ' analog input 1, which would get the defaults twice while analog input 2 got
                ' none.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_3.ToString
                ' Analog input 3 is the 3rd var added, and 129 of the 132 remain after it.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_3

                newVar = _vars.Add(Me, TheVarAddress)
                ' Each Add is a separate call, and nothing in this method removes a var. If one of
                ' these calls throws, the channels added before it stay in _vars and the later
                ' ones are never created.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' When copying a pair of lines to add a channel, edit both names. A copy that
                ' changed only the EnumID line to VAR_ANALOGINPUT_4 while this ID line still read
                ' VAR_ANALOGINPUT_3 would give one var two different member names.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_4

                ' The address passed here still holds the config assigned once at the top of the
                ' branch. Only ID and EnumID differ from the previous Add, so analog inputs 3 and
                ' 4 share every other address setting.
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_5.ToString
                ' Analog input 5 is the 5th var this call adds.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_6.ToString
                ' Analog input 6 is the 6th var added. One third of the 18 analog inputs exist
                ' once it is in.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_6

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_7.ToString
                ' Analog input 7 is the 7th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_7

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_8.ToString
                ' Analog input 8 is the 8th var this call adds.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_8

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_9.ToString
                ' After analog input 9, half of the 18 analog inputs exist and 123 of the 132 vars
                ' remain.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_9

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_10.ToString
                ' Analog input 10 is the 10th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_10

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_11.ToString
                ' Analog input 11 is the 11th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_11

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_12.ToString
                ' Analog input 12 is the 12th var. Two thirds of the analog inputs exist after it.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_12

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_13.ToString
                ' Analog input 13 is the 13th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_13

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_14.ToString
                ' Analog input 14 is the 14th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_14

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_15.ToString
                ' Analog input 15 is the 15th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_15

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_16.ToString
                ' Analog input 16 is the 16th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_16

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_17.ToString
                ' Analog input 17 is the 17th var, one short of the end of the analog group.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_17

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Analog input 18 is the last analog input. Math channels follow in the same way
                ' and fill positions 19 to 36 of this branch.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_18.ToString
                ' Analog input 18 is the 18th var, so the rule that a channel's number equals its
                ' position holds for the whole analog group.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_18

                newVar = _vars.Add(Me, TheVarAddress)
                ' The real branch has now made 18 Add calls and 18 GetValuesFrom calls, one pair
                ' per analog input.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Math channels 1 to 18 go through the same Add call and the same defaults as the
                ' analog inputs. Nothing in this branch tells them apart apart from their EnumID.
                TheVarAddress.ID = VARS_VR18.VAR_MATH_1.ToString
                ' Math channel N is the (18 + N)th var added, so math 1 is the 19th.
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_1

                ' This Add sees an address that differs from the analog input 18 call only in ID
                ' and EnumID. The collection gets no other sign that this is a math channel.
                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_2.ToString
                ' Math 2 is the 20th var (18 + 2).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_2

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_3.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_3

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_4.ToString
                ' Math 4 is the 22nd var (18 + 4).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_4

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_5.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_6.ToString
                ' Math 6 is the 24th var (18 + 6).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_6

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_7.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_7

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_8.ToString
                ' Math 8 is the 26th var (18 + 8).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_8

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_9.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_9

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_10.ToString
                ' Math 10 is the 28th var (18 + 10).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_10

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_11.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_11

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_12.ToString
                ' Math 12 is the 30th var (18 + 12).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_12

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_13.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_13

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_14.ToString
                ' Math 14 is the 32nd var (18 + 14).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_14

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_15.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_15

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_16.ToString
                ' Math 16 is the 34th var (18 + 16).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_16

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_17.ToString
                ' Math 17 is the 35th var, one short of the end of the analog and math block.
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_17

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Last math channel. This completes 36 vars: 18 analog inputs and 18 math
                ' channels.
                TheVarAddress.ID = VARS_VR18.VAR_MATH_18.ToString
                ' Math 18 is the 36th var (18 + 18).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_18

                newVar = _vars.Add(Me, TheVarAddress)
                ' These are the last short-operation defaults of the math group. 96 vars remain
                ' for this branch after it (132 − 36).
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Digital inputs run from 1 to 36, twice the count of the analog channels. In this
                ' branch they use the same Add and the same short-operation defaults as the analog
                ' channels.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_1.ToString
                ' Digital input N is the (36 + N)th var added, so digital input 1 is the 37th.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_1

                newVar = _vars.Add(Me, TheVarAddress)
                ' Digital channels take the same defaultShortOperation object as the analog ones.
                ' A setting in that object therefore reaches both kinds of channel.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_2

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_3.ToString
                ' Digital input 3 is the 39th var (36 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_3

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_4

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_5.ToString
                ' Digital input 5 is the 41st var (36 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_6

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_7.ToString
                ' Digital input 7 is the 43rd var (36 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_7

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_8

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_9.ToString
                ' Digital input 9 is the 45th var (36 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_9

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_10

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_11.ToString
                ' Digital input 11 is the 47th var (36 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_11

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_12

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_13.ToString
                ' Digital input 13 is the 49th var (36 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_13

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_14

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_15.ToString
                ' Digital input 15 is the 51st var (36 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_15

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_16

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_17.ToString
                ' Digital input 17 is the 53rd var (36 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_17

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Digital inputs 19 to 36 continue the same sequence without a break. The
                ' numbering is not tied to the 18 analog channels.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_18.ToString
                ' Digital input 18 is the 54th var (36 + 18), halfway through the 36 digital
                ' inputs.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_18

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_19.ToString
                ' Digital input 19 is the 55th var. It is the first channel in this branch
                ' numbered above 18.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_19

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_20.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_20

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_21.ToString
                ' Digital input 21 is the 57th var (36 + 21).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_21

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_22.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_22

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_23.ToString
                ' Digital input 23 is the 59th var (36 + 23).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_23

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_24.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_24

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_25.ToString
                ' Digital input 25 is the 61st var (36 + 25).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_25

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_26.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_26

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_27.ToString
                ' Digital input 27 is the 63rd var (36 + 27).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_27

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_28.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_28

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_29.ToString
                ' Digital input 29 is the 65th var (36 + 29).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_29

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_30.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_30

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_31.ToString
                ' Digital input 31 is the 67th var (36 + 31).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_31

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_32.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_32

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_33.ToString
                ' Digital input 33 is the 69th var (36 + 33).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_33

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_34.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_34

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_35.ToString
                ' Digital input 35 is the 71st var (36 + 35).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_35

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Digital input 36 is the last one. At this point the branch holds 72 vars.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_36.ToString
                ' Digital input 36 is the 72nd var (36 + 36).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_36

                newVar = _vars.Add(Me, TheVarAddress)
                ' 60 vars remain after this one: 36 digital outputs, 18 totalizers and 6 counters.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Digital outputs 1 to 36 are created after all the digital inputs, with the same
                ' Add call and defaults. Any direction-specific behaviour is not set here.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_1.ToString
                ' Digital output N is the (72 + N)th var added, so digital output 1 is the 73rd.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_1

                newVar = _vars.Add(Me, TheVarAddress)
                ' Outputs receive the same defaults as inputs. An output that needs other protocol
                ' settings would need them applied by a further call after this one.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_2

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_3.ToString
                ' Digital output 3 is the 75th var (72 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_3

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_4

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_5.ToString
                ' Digital output 5 is the 77th var (72 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_6

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_7.ToString
                ' Digital output 7 is the 79th var (72 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_7

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_8

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_9.ToString
                ' Digital output 9 is the 81st var (72 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_9

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_10

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_11.ToString
                ' Digital output 11 is the 83rd var (72 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_11

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_12

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_13.ToString
                ' Digital output 13 is the 85th var (72 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_13

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_14

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_15.ToString
                ' Digital output 15 is the 87th var (72 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_15

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_16

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_17.ToString
                ' Digital output 17 is the 89th var (72 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_17

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_18.ToString
                ' Digital output 18 is the 90th var (72 + 18), halfway through the outputs.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_18

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_19.ToString
                ' Digital output 19 is the 91st var (72 + 19).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_19

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_20.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_20

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_21.ToString
                ' Digital output 21 is the 93rd var (72 + 21).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_21

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_22.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_22

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_23.ToString
                ' Digital output 23 is the 95th var (72 + 23).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_23

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_24.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_24

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_25.ToString
                ' Digital output 25 is the 97th var (72 + 25).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_25

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_26.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_26

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_27.ToString
                ' Digital output 27 is the 99th var (72 + 27).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_27

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_28.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_28

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_29.ToString
                ' Digital output 29 is the 101st var (72 + 29).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_29

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_30.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_30

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_31.ToString
                ' Digital output 31 is the 103rd var (72 + 31).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_31

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_32.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_32

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_33.ToString
                ' Digital output 33 is the 105th var (72 + 33).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_33

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_34.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_34

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_35.ToString
                ' Digital output 35 is the 107th var (72 + 35).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_35

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Digital output 36 closes the digital block. The branch now holds 108 vars.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_36.ToString
                ' Digital output 36 is the 108th var (72 + 36).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_36

                newVar = _vars.Add(Me, TheVarAddress)
                ' 24 vars remain after this one: 18 totalizers and 6 counters.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Totalizers 1 to 18 get the same treatment as every other channel in this branch:
                ' a shared config, short-operation defaults, and an ID equal to the enum name.
                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_1.ToString
                ' Totalizer N is the (108 + N)th var added, so totalizer 1 is the 109th.
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_1

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_2

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_3.ToString
                ' Totalizer 3 is the 111th var (108 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_3

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_4

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_5.ToString
                ' Totalizer 5 is the 113th var (108 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_6

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_7.ToString
                ' Totalizer 7 is the 115th var (108 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_7

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_8

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_9.ToString
                ' Totalizer 9 is the 117th var (108 + 9), halfway through the totalizers.
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_9

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_10

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_11.ToString
                ' Totalizer 11 is the 119th var (108 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_11

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_12

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_13.ToString
                ' Totalizer 13 is the 121st var (108 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_13

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_14

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_15.ToString
                ' Totalizer 15 is the 123rd var (108 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_15

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_16

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_17.ToString
                ' Totalizer 17 is the 125th var (108 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_17

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Totalizer 18 is the last totalizer, bringing the branch to 126 vars.
                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_18.ToString
                ' Totalizer 18 is the 126th var (108 + 18).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_18

                newVar = _vars.Add(Me, TheVarAddress)
                ' Only the 6 counters remain after this one.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Counters stop at 6, unlike the other groups, which have 18 or 36 channels. The
                ' counters are created last, so they take positions 127 to 132.
                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_1.ToString
                ' Counter N is the (126 + N)th var added, so counter 1 is the 127th.
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_1

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_2.ToString
                ' Counter 2 is the 128th var (126 + 2).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_2

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_3.ToString
                ' Counter 3 is the 129th var (126 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_3

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_4.ToString
                ' Counter 4 is the 130th var (126 + 4).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_4

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_5.ToString
                ' Counter 5 is the 131st var (126 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_5

                newVar = _vars.Add(Me, TheVarAddress)
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Counter 6 is the final var of the real branch. A new channel type appended here
                ' must also be appended at the end of the simulation branch.
                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_6.ToString
                ' Counter 6 is the 132nd and last var (126 + 6).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_6

                newVar = _vars.Add(Me, TheVarAddress)
                ' The real branch ends here. It has made 132 calls to _vars.Add(Me, address), each
                ' followed at once by one GetValuesFrom on the var it returned, and no statement
                ' follows before End If.
                newVar.ProtocolConfig.GetValuesFrom(defaultShortOperation)

            Else

                ' The simulation branch repeats the same config setup, so simulated channels have
                ' datalogger support turned off exactly like the real ones.
                theConfig.DataloggerSupported = False
                ' This assignment is needed here too, because only one branch runs per call.
                ' Without it the simulated vars would be built from whatever VarConfig the address
                ' carried when CreateVars was entered.
                TheVarAddress.VarConfig = theConfig
                ' As in the real branch, ID and EnumID must be overwritten before each constructor
                ' call, because the constructor receives the same reused address object.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_1.ToString
                ' Simulated analog input 1 is the first var added in this branch, matching real
                ' analog input 1.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_1

                ' A simulated analog var is constructed from this device and the current address.
                ' Unlike the real branch, it gets its protocol values before it is added. This
                ' order works here because the var already exists once the constructor returns.
                Dim varSimul As New Simulate.SimVarAnalog(Me, TheVarAddress)
                ' Because the values are applied before Add, the var already holds the
                ' short-operation values when _vars receives it. In the real branch the values
                ' arrive only after Add returns.
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' The prebuilt var is handed to the collection through the Add overload that takes
                ' a var, instead of letting the collection create it from the address.
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_2.ToString
                ' Simulated analog input N is again the Nth var added, the same position it has in
                ' the real branch.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_2

                ' varSimul gets a New instance for every channel. Adding the same variable again
                ' without New would add one object under two channel identities, and the second
                ' identity would be lost.
                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                ' Assigning the new object to varSimul only moves the local reference. The analog
                ' input 1 object already handed to _vars stays there.
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' The Add overload used here receives only the var, not the device. The device
                ' reached the var earlier, through the constructor's Me argument.
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_3.ToString
                ' Simulated analog input 3 is the 3rd var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_3

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_4

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_5.ToString
                ' Simulated analog input 5 is the 5th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_5

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_6

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_7.ToString
                ' Simulated analog input 7 is the 7th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_7

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_8

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_9.ToString
                ' Simulated analog input 9 is the 9th var, halfway through the analog inputs.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_9

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_10

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_11.ToString
                ' Simulated analog input 11 is the 11th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_11

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_12

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_13.ToString
                ' Simulated analog input 13 is the 13th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_13

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_14

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_15.ToString
                ' Simulated analog input 15 is the 15th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_15

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_16

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_17.ToString
                ' Simulated analog input 17 is the 17th var added.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_17

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                ' Analog input 18 is the last simulated analog input. Simulated math channels
                ' follow with the same SimVarAnalog type.
                TheVarAddress.ID = VARS_VR18.VAR_ANALOGINPUT_18.ToString
                ' Simulated analog input 18 is the 18th var, the same position as the real one.
                TheVarAddress.EnumID = VARS_VR18.VAR_ANALOGINPUT_18

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' Eighteen SimVarAnalog objects are now in _vars, one per analog input.
                _vars.Add(varSimul)

                ' Math channels are simulated with SimVarAnalog, the same type as the analog
                ' inputs. They keep the same order as in the real branch.
                TheVarAddress.ID = VARS_VR18.VAR_MATH_1.ToString
                ' Simulated math N is the (18 + N)th var, so math 1 is the 19th, as in the real
                ' branch.
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_1

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_2

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_3.ToString
                ' Simulated math 3 is the 21st var (18 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_3

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_4

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_5.ToString
                ' Simulated math 5 is the 23rd var (18 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_5

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_6

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_7.ToString
                ' Simulated math 7 is the 25th var (18 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_7

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_8

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_9.ToString
                ' Simulated math 9 is the 27th var (18 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_9

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_10

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_11.ToString
                ' Simulated math 11 is the 29th var (18 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_11

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_12

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_13.ToString
                ' Simulated math 13 is the 31st var (18 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_13

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_14

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_15.ToString
                ' Simulated math 15 is the 33rd var (18 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_15

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_16

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_MATH_17.ToString
                ' Simulated math 17 is the 35th var (18 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_17

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                ' Last simulated math channel. This completes the first 36 simulated vars,
                ' matching the first 36 real ones.
                TheVarAddress.ID = VARS_VR18.VAR_MATH_18.ToString
                ' Simulated math 18 is the 36th var (18 + 18).
                TheVarAddress.EnumID = VARS_VR18.VAR_MATH_18

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' varSimul is left pointing at math 18 while the digital channels are built with
                ' varSimulDig. It is next reassigned at the first totalizer.
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_1.ToString
                ' These two lines come before the declaration of varSimulDig. Dim ... As New runs
                ' the SimVarDigital constructor at once, using whatever identity the address holds
                ' at that moment.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_1

                ' Digital channels need SimVarDigital, so a separate variable of that type holds
                ' them. Each channel still gets a fresh instance and the short-operation defaults
                ' before it is added.
                Dim varSimulDig As New Simulate.SimVarDigital(Me, TheVarAddress)
                ' Simulated digital input 1 is the 37th var (36 + 1), matching the real one.
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_2.ToString
                ' Simulated digital input 2 is the 38th var (36 + 2).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_2

                ' Each further digital input builds a new SimVarDigital object. Reusing
                ' varSimulDig without New would add one object twice.
                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_3.ToString
                ' Simulated digital input 3 is the 39th var (36 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_3

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_4

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_5.ToString
                ' Simulated digital input 5 is the 41st var (36 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_5

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_6

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_7.ToString
                ' Simulated digital input 7 is the 43rd var (36 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_7

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_8

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_9.ToString
                ' Simulated digital input 9 is the 45th var (36 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_9

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_10

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_11.ToString
                ' Simulated digital input 11 is the 47th var (36 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_11

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_12

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_13.ToString
                ' Simulated digital input 13 is the 49th var (36 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_13

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_14

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_15.ToString
                ' Simulated digital input 15 is the 51st var (36 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_15

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_16

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_17.ToString
                ' Simulated digital input 17 is the 53rd var (36 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_17

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_18.ToString
                ' Simulated digital input 18 is the 54th var (36 + 18), halfway through the
                ' simulated inputs.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_18

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_19.ToString
                ' Simulated digital input 19 is the 55th var (36 + 19).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_19

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_20.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_20

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_21.ToString
                ' Simulated digital input 21 is the 57th var (36 + 21).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_21

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_22.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_22

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_23.ToString
                ' Simulated digital input 23 is the 59th var (36 + 23).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_23

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_24.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_24

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_25.ToString
                ' Simulated digital input 25 is the 61st var (36 + 25).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_25

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_26.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_26

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_27.ToString
                ' Simulated digital input 27 is the 63rd var (36 + 27).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_27

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_28.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_28

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_29.ToString
                ' Simulated digital input 29 is the 65th var (36 + 29).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_29

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_30.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_30

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_31.ToString
                ' Simulated digital input 31 is the 67th var (36 + 31).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_31

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_32.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_32

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_33.ToString
                ' Simulated digital input 33 is the 69th var (36 + 33).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_33

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_34.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_34

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_35.ToString
                ' Simulated digital input 35 is the 71st var (36 + 35).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_35

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                ' Digital input 36 ends the simulated inputs, at the same position 72 as in the
                ' real branch.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALINPUT_36.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALINPUT_36

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' Thirty-six SimVarDigital objects are now in _vars, one per digital input.
                _vars.Add(varSimulDig)

                ' Digital outputs are simulated with the same SimVarDigital type as the inputs.
                ' Only the EnumID distinguishes an output from an input here.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_1.ToString
                ' Simulated digital output N is the (72 + N)th var, so output 1 is the 73rd.
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_1

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                ' The constructor above already received the address carrying digital output 1's
                ' identity. These defaults go to the new var object, not to the address.
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_2

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_3.ToString
                ' Simulated digital output 3 is the 75th var (72 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_3

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_4

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_5.ToString
                ' Simulated digital output 5 is the 77th var (72 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_5

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_6

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_7.ToString
                ' Simulated digital output 7 is the 79th var (72 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_7

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_8

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_9.ToString
                ' Simulated digital output 9 is the 81st var (72 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_9

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_10

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_11.ToString
                ' Simulated digital output 11 is the 83rd var (72 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_11

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_12

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_13.ToString
                ' Simulated digital output 13 is the 85th var (72 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_13

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_14

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_15.ToString
                ' Simulated digital output 15 is the 87th var (72 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_15

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_16

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_17.ToString
                ' Simulated digital output 17 is the 89th var (72 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_17

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_18.ToString
                ' Simulated digital output 18 is the 90th var (72 + 18).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_18

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_19.ToString
                ' Simulated digital output 19 is the 91st var (72 + 19).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_19

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_20.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_20

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_21.ToString
                ' Simulated digital output 21 is the 93rd var (72 + 21).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_21

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_22.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_22

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_23.ToString
                ' Simulated digital output 23 is the 95th var (72 + 23).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_23

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_24.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_24

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_25.ToString
                ' Simulated digital output 25 is the 97th var (72 + 25).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_25

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_26.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_26

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_27.ToString
                ' Simulated digital output 27 is the 99th var (72 + 27).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_27

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_28.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_28

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_29.ToString
                ' Simulated digital output 29 is the 101st var (72 + 29).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_29

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_30.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_30

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_31.ToString
                ' Simulated digital output 31 is the 103rd var (72 + 31).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_31

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_32.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_32

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_33.ToString
                ' Simulated digital output 33 is the 105th var (72 + 33).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_33

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_34.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_34

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_35.ToString
                ' Simulated digital output 35 is the 107th var (72 + 35).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_35

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimulDig)

                ' Digital output 36 is the last simulated digital channel. Simulated totalizers
                ' follow at position 109.
                TheVarAddress.ID = VARS_VR18.VAR_DIGITALOUTPUT_36.ToString
                ' Simulated digital output 36 is the 108th var (72 + 36).
                TheVarAddress.EnumID = VARS_VR18.VAR_DIGITALOUTPUT_36

                varSimulDig = New Simulate.SimVarDigital(Me, TheVarAddress)
                varSimulDig.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' After this Add, 72 SimVarDigital objects are in _vars: 36 inputs and 36 outputs.
                ' No further SimVarDigital is built in this method.
                _vars.Add(varSimulDig)

                ' Totalizers are simulated as analog values. varSimul, declared for the analog
                ' inputs, is reused with a new SimVarAnalog for each totalizer.
                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_1.ToString
                ' Simulated totalizer N is the (108 + N)th var, so totalizer 1 is the 109th.
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_1

                ' varSimul is reassigned here for the first time since math 18. The math 18 object
                ' stays in _vars.
                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                ' The protocol source is the same as for the real totalizer, so the two modes
                ' differ in the var's type and construction but not in the defaults applied.
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_2.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_2

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_3.ToString
                ' Simulated totalizer 3 is the 111th var (108 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_3

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_4.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_4

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_5.ToString
                ' Simulated totalizer 5 is the 113th var (108 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_5

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_6.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_6

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_7.ToString
                ' Simulated totalizer 7 is the 115th var (108 + 7).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_7

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_8.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_8

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_9.ToString
                ' Simulated totalizer 9 is the 117th var (108 + 9).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_9

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_10.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_10

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_11.ToString
                ' Simulated totalizer 11 is the 119th var (108 + 11).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_11

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_12.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_12

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_13.ToString
                ' Simulated totalizer 13 is the 121st var (108 + 13).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_13

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_14.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_14

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_15.ToString
                ' Simulated totalizer 15 is the 123rd var (108 + 15).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_15

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_16.ToString
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_16

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_17.ToString
                ' Simulated totalizer 17 is the 125th var (108 + 17).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_17

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                ' Totalizer 18 is the last simulated totalizer, bringing the branch to 126 vars,
                ' the same count as the real branch at this point.
                TheVarAddress.ID = VARS_VR18.VAR_TOTALIZER_18.ToString
                ' Simulated totalizer 18 is the 126th var (108 + 18).
                TheVarAddress.EnumID = VARS_VR18.VAR_TOTALIZER_18

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                ' Counters are also simulated with SimVarAnalog. Their count of 6 must match the
                ' real branch, so that both modes end with the same 132 EnumIDs.
                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_1.ToString
                ' Simulated counter N is the (126 + N)th var, so counter 1 is the 127th.
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_1

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_2.ToString
                ' Simulated counter 2 is the 128th var (126 + 2).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_2

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_3.ToString
                ' Simulated counter 3 is the 129th var (126 + 3).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_3

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_4.ToString
                ' Simulated counter 4 is the 130th var (126 + 4).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_4

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_5.ToString
                ' Simulated counter 5 is the 131st var (126 + 5).
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_5

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(varSimul)

                ' Counter 6 is the final simulated var. Keep it last so the order matches the real
                ' branch, which also ends with counter 6.
                TheVarAddress.ID = VARS_VR18.VAR_COUNTER_6.ToString
                ' Simulated counter 6 is the 132nd var (126 + 6), the same position as the real
                ' counter 6.
                TheVarAddress.EnumID = VARS_VR18.VAR_COUNTER_6

                varSimul = New Simulate.SimVarAnalog(Me, TheVarAddress)
                varSimul.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' After this Add the branch has handed 132 separate objects to _vars. 60 are
                ' SimVarAnalog (18 analog inputs, 18 math, 18 totalizers and 6 counters) and 72
                ' are SimVarDigital (36 inputs and 36 outputs).
                _vars.Add(varSimul)

            End If

        End Sub

    End Class
End Namespace
