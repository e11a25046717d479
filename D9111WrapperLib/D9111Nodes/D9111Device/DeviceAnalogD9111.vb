' Drives one D9111 I/O device inside the CALRAVEL node framework by turning var reads and writes
' into queued tasks, and those tasks into driver requests. ReadVar and WriteVar only check the var
' id and enqueue a TaskD9111 through TaskAdd. NetRequest later runs the task, reaches the driver
' through SimpleReadRequest, WriteOutput or WriteReset, and stores the results with
' SetVarValueByNetRequest. Reads work on whole blocks: one request returns the 24 input bytes or
' the 8 output bytes and refreshes every var of that block, which is why ReadTasksAreLinked lets
' tasks inside one block merge. CreateVars builds the real or simulated var set that the request
' helpers look up through _vars, and Init fills the model fields before calling InitBase.
Imports Peldedor.Adranon
Imports Peldedor.Galvalia
Imports Peldedor.Calcara

Imports CALRAVEL
Imports CALRAVEL.Exceptions
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Simulate

Imports D9111WrapperLib.D9111Nodes.D9111Devices
Imports D9111WrapperLib.D9111Nodes.TasksD9111

Namespace D9111Nodes.D9111Device
    ''' <summary>
    ''' Device node for the D9111: holds the var set, answers model and type queries, and maps each
    ''' task action onto driver calls. All hardware traffic goes through the driver owned by the
    ''' grandparent node (Me._parent.Parent.Driver), and this class formats the arguments that
    ''' driver receives.
    ''' </summary>
    Public Class DeviceAnalogD9111
        Inherits CALRAVEL.Nodes.Devices.Device

        ''' <summary>
        ''' Backing field for the Tracing property; it is only read and written through that
        ''' property.
        ''' </summary>
        Private m_bTracing As Boolean
        ''' <summary>
        ''' Model text, origin text and numeric model code, all filled once in Init and returned
        ''' unchanged by the DeviceModel, DeviceOrigin and EnumDeviceModel properties.
        ''' </summary>
        Private _DeviceModel As String
        Private _enumDeviceModel As Short
        Private _DeviceOrigin As String


        ' -----------------------------------------------------------------------------------
        ' Vars
        ' ----
        ' Notificacion que el VALOR de una Var ha cambiado   (¡¡¡dentro del Dispositivo!!!)
        '   Cada dispositivo "sabrá" como atrapar en su lógica interna los cambios de ciertas VARS
        '   Forzar a pasar por acá de ser necesario
        '
        ' Source: VAR_CHANGED_SOURCE.
        '           VAR_CHANGED_BY_NET_REQUEST  / VAR_CHANGED_BY_USER / VAR_CHANGED_BY_TASK  / VAR_CHANGED_FROM_DRIVER 
        ' -----------------------------------------------------------------------------------
        Protected Overrides Sub VarIsChanged(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal reason As CALRAVEL.Nodes.Vars.VAR_CHANGED_REASON)
        End Sub

        ' -----------------------------------------------------------------------------------
        ' TASKS
        ' -----------------------------------------------------------------------------------
        ' Chequea que dos read Tasks se puedan unificar
        ' ---------------------------------------------
        ' Devuelve TRUE -  si pueden unificarse  las Tasks
        '           FALSE - no pueden   (o desconoce donde ponerlo)
        ' ----------------------------------------------------------------
        Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean

            ' Only read-type tasks can merge, so any other action in task1 (for example
            ' TA_SET_VAR) skips this block and reaches the final Return False.
            Select Case task1.Command.Action

                ' GET and POLL are treated alike: a one-shot read and a poll of the same block
                ' need the same device request, so they may share it.
                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                    ' The empty GET/POLL case lets the code fall through to the var comparison,
                    ' while any other action in task2 stops here with False.
                    Select Case task2.Command.Action
                        Case TASK_ACTION.TA_POLL_VAR, TASK_ACTION.TA_GET_VAR
                        Case Else
                            Return False
                    End Select


                    ' EnumID is converted to VARS_D9111 on assignment so the Case ranges below can
                    ' compare enum positions.
                    Dim VarEnum1, VarEnum2 As VARS_D9111

                    VarEnum1 = task1.Command.Var.Address.EnumID
                    VarEnum2 = task2.Command.Var.Address.EnumID

                    ' Identical vars always merge, whatever their block.
                    If VarEnum1 = VarEnum2 Then
                        Return True
                    End If

                    ' The two groups match the two blocks NetRequest fetches in one driver call,
                    ' so a merged task is served by a single read. Example: a GET on
                    ' VAR_DIGITALINPUT_3 and a POLL on VAR_ANALOGINPUT_L_5 both fall in the first
                    ' range and return True; a GET on VAR_DIGITALOUTPUT_2 and a GET on
                    ' VAR_DIGITALINPUT_1 fall in different ranges and reach Return False.
                    Select Case VarEnum1

                        ' The range depends on the enum order: every analog high, analog low and
                        ' digital input id must lie between VAR_ANALOGINPUT_H_1 and
                        ' VAR_DIGITALINPUT_8, so reordering VARS_D9111 changes which vars merge.
                        Case VARS_D9111.VAR_ANALOGINPUT_H_1 To VARS_D9111.VAR_DIGITALINPUT_8
                            Select Case VarEnum2
                                Case VARS_D9111.VAR_ANALOGINPUT_H_1 To VARS_D9111.VAR_DIGITALINPUT_8
                                    Return True
                            End Select

                        Case VARS_D9111.VAR_DIGITALOUTPUT_1 To VARS_D9111.VAR_DIGITALOUTPUT_8
                            Select Case VarEnum2
                                Case VARS_D9111.VAR_DIGITALOUTPUT_1 To VARS_D9111.VAR_DIGITALOUTPUT_8
                                    Return True
                            End Select
                    End Select


            End Select


            ' Reached for non-read actions, for vars in different blocks, and for a var outside
            ' both ranges (such as VAR_RESET) paired with a different var.
            Return False
        End Function

        ' -----------------------------------------------------------------------------------
        '   Read
        ' ---------------
        '   Tiene que encolar la tarea (llamar a base.Me_TaskAdd)
        '   Retorna TaskAsyncResult
        ' ---------------------------------------------------------------------------
        Protected Overrides Function ReadVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
            ' Read path: the var is checked against the readable range and a TA_GET_VAR task is
            ' queued; the device is not contacted here, only later when NetRequest runs the task.
            Dim Task As TaskD9111
            Dim Result As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
            ' The accepted range runs from the first analog input through the last digital output,
            ' so both input and output vars can be read; VAR_RESET and any other id go to the
            ' exception.
            Select Case CType(var.Address.EnumID, VARS_D9111)
                Case VARS_D9111.VAR_ANALOGINPUT_H_1 To VARS_D9111.VAR_DIGITALOUTPUT_8
                    ' The task gets the driver from the grandparent node, this device as owner,
                    ' the var and the caller's args, which NetRequest later reads as cmd.Args.
                    Task = New TaskD9111(TASK_ACTION.TA_GET_VAR, Me._parent.Parent.Driver, Me, var, args)
                    ' TaskAdd queues at normal priority and returns the async handle the caller
                    ' waits on; Result is always assigned when the method returns, because the
                    ' other branch throws.
                    Result = MyBase.TaskAdd(Task, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)
                Case Else
                    ' Unsupported ids fail at once with ERR_UNSUPPORTED_VAR instead of queuing a
                    ' task that NetRequest would reject later.
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "ReadVar undefined Var")
            End Select
            Return Result
        End Function

        ' -----------------------------------------------------------------------------------
        '   Write
        ' ---------------
        '   Tiene que encolar la tarea (llamar a base.Me_TaskAdd)
        '   Retorna TaskAsyncResult
        ' ---------------------------------------------------------------------------
        Protected Overrides Function WriteVar(ByVal var As CALRAVEL.Nodes.Vars.Var, ByVal args As System.Collections.ArrayList) As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult
            ' Write path, same shape as ReadVar but with TA_SET_VAR and a different accepted
            ' range.
            Dim Task As TaskD9111
            Dim Result As Peldedor.Calcara.Threading.Tasks.TaskAsyncResult

            ' Writable ids run from VAR_DIGITALOUTPUT_1 through VAR_RESET, so the eight outputs
            ' and the reset command are accepted and every input id throws.
            Select Case CType(var.Address.EnumID, VARS_D9111)

                Case VARS_D9111.VAR_DIGITALOUTPUT_1 To VARS_D9111.VAR_RESET
                    ' args travels with the task; for an output NetRequest takes the boolean state
                    ' from its first element, so a caller must pass at least one element when
                    ' writing an output.
                    Task = New TaskD9111(TASK_ACTION.TA_SET_VAR, Me._parent.Parent.Driver, Me, var, args)
                    ' Queued at normal priority like reads, so writes are not placed ahead of
                    ' pending reads by this code.
                    Result = MyBase.TaskAdd(Task, Peldedor.Calcara.Threading.Tasks.TASK_PRIORITY.TASK_PRIORITY_NORMAL)

                Case Else
                    ' Reached for every input id and any id outside the writable range.
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "WriteVar - invalid variable")
            End Select

            Return Result
        End Function


        ' -----------------------------------------------------------------------------------
        ' --- NetRequest  - Task Run en el SubThread  - Owner del Socket ------------------
        ' -----------------------------------------------------------------------------------
        '   - Debe comunicarse llamando al Driver NetRequest
        '       Enviar Comando
        '       Recibir Respuesta
        '       Setear Valor en las VARs   (SetVarValueByNetRequest)
        '       Setear la Task.RtnArg del cmd de ser usado (Unicamente posible para la Task de Lectura)
        '
        ' -RValor(Redundante)-
        ' Puede Retornar por:
        '       Return Value   (Tipicamente, si el libero el semaforo)    ó
        '       cmd.RtnArgs
        '   Redundante, Usa solo por Return Value (RtnArgs para Read Task Values)
        Protected Overrides Sub NetRequest(ByVal args As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs)
            ' The command carries the action, the target var, the argument list and, after a
            ' driver call, the reply in RtnArgs.
            Dim cmd As TaskCommand = args.Command

            ' Dispatch is first by action and then by var block; each unsupported combination ends
            ' in a CALRAVELException with ERR_UNSUPPORTED_VAR.
            Select Case cmd.Action
                Case TASK_ACTION.TA_GET_VAR, TASK_ACTION.TA_POLL_VAR
                    ' Whichever var of a block was asked for, the whole block is read and written
                    ' back, so one task refreshes all of its sibling vars too.
                    Dim varID As VARS_D9111 = cmd.Var.Address.EnumID
                    Select Case varID

                        ' Input block: one request returns 24 bytes that map by position onto the
                        ' 8 analog high, 8 analog low and 8 digital input vars.
                        Case VARS_D9111.VAR_ANALOGINPUT_H_1 To VARS_D9111.VAR_DIGITALINPUT_8
                            Dim onlyOne As Boolean
                            onlyOne = (cmd.Action = TASK_ACTION.TA_POLL_VAR)

                            Dim HexaInputs() As Byte
                            HexaInputs = Nothing

                            ' HexaInputs is passed ByRef and is replaced by the array the driver
                            ' returned; it starts as Nothing, so ReadInput must succeed before the
                            ' indexing below.
                            ReadInput(cmd, HexaInputs)

                            ' Fixed byte layout: index 0 to 7 feed VAR_ANALOGINPUT_H_1 to H_8, 8
                            ' to 15 feed L_1 to L_8, and 16 to 23 feed VAR_DIGITALINPUT_1 to 8.
                            ' Example: byte 19 lands in VAR_DIGITALINPUT_4 (19 minus 16 gives
                            ' offset 3, the fourth input). Changing the device reply format means
                            ' changing this table.
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_1, HexaInputs(0))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_2, HexaInputs(1))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_3, HexaInputs(2))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_4, HexaInputs(3))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_5, HexaInputs(4))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_6, HexaInputs(5))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_7, HexaInputs(6))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_H_8, HexaInputs(7))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_1, HexaInputs(8))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_2, HexaInputs(9))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_3, HexaInputs(10))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_4, HexaInputs(11))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_5, HexaInputs(12))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_6, HexaInputs(13))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_7, HexaInputs(14))
                            SetVarValueByNetRequest(VARS_D9111.VAR_ANALOGINPUT_L_8, HexaInputs(15))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_1, HexaInputs(16))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_2, HexaInputs(17))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_3, HexaInputs(18))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_4, HexaInputs(19))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_5, HexaInputs(20))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_6, HexaInputs(21))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_7, HexaInputs(22))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALINPUT_8, HexaInputs(23))


                        ' Output block: reading any digital output fetches all eight output states
                        ' in one request.
                        Case VARS_D9111.VAR_DIGITALOUTPUT_1 To VARS_D9111.VAR_DIGITALOUTPUT_8
                            Dim onlyOne As Boolean
                            onlyOne = (cmd.Action = TASK_ACTION.TA_POLL_VAR)

                            Dim HexaInputs() As Byte
                            HexaInputs = Nothing

                            ' ReadOutput fills HexaInputs ByRef with the driver's output bytes;
                            ' the name is shared with the input branch but here the bytes hold
                            ' output states.
                            ReadOutput(cmd, HexaInputs)

                            ' Index n maps to VAR_DIGITALOUTPUT_(n+1); for example byte 5 sets
                            ' VAR_DIGITALOUTPUT_6.
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_1, HexaInputs(0))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_2, HexaInputs(1))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_3, HexaInputs(2))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_4, HexaInputs(3))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_5, HexaInputs(4))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_6, HexaInputs(5))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_7, HexaInputs(6))
                            SetVarValueByNetRequest(VARS_D9111.VAR_DIGITALOUTPUT_8, HexaInputs(7))

                        ' Any read of an id outside both blocks, such as VAR_RESET, ends here;
                        ' ReadVar already rejects VAR_RESET, so this is reached only by tasks
                        ' queued some other way.
                        Case Else
                            Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Var")
                    End Select

                ' Write path: the var id decides between the reset command and a single output
                ' write.
                Case TASK_ACTION.TA_SET_VAR
                    Dim varID As VARS_D9111 = cmd.Var.Address.EnumID
                    Select Case varID

                        ' The range covers the eight outputs plus VAR_RESET, matching what
                        ' WriteVar accepts.
                        Case VARS_D9111.VAR_DIGITALOUTPUT_1 To VARS_D9111.VAR_RESET

                            ' Reset takes no value argument; after the driver call the reset var
                            ' is stored as 0, so it never keeps a pending value between resets.
                            If varID = VARS_D9111.VAR_RESET Then
                                WriteReset(varID, cmd)
                                SetVarValueByNetRequest(cmd.Var, 0)
                            Else
                                Dim Value As Boolean
                                ' The state must be read before WriteOutput runs, because
                                ' WriteOutput clears cmd.Args and refills it with the driver
                                ' arguments. CBool turns the caller's first argument into the
                                ' on/off state, and a missing element makes this line throw.
                                Value = CBool(cmd.Args(0))

                                ' The var's value is only updated after WriteOutput returns, so a
                                ' driver failure that throws leaves the stored output state
                                ' unchanged.
                                WriteOutput(varID, Value, cmd)
                                ' -- From Driver Call  Task.Var.SetVarValueByNetRequest
                                SetVarValueByNetRequest(cmd.Var, Value)
                            End If

                        Case Else
                            Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "Net Request undefined Var")
                    End Select

                ' Any action other than GET, POLL or SET is rejected, whatever the var.
                Case Else
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_UNSUPPORTED_VAR, "undefined Action")

            End Select
        End Sub

        ''' <summary>
        ''' Fetches the 24-byte input block and hands it back through the ByRef parameter; the cmd
        ''' passed in is reused for the driver call, so its Args and ProtocolConfig are overwritten.
        ''' </summary>
        Private Sub ReadInput(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs() As Byte)
            'Lee la entrada
            SimpleReadRequest(VARS_D9111.VAR_ANALOGINPUT_H_1, cmd)
            Dim bytes() As Byte
            ' The driver must place a Byte() in RtnArgs(0); any other type makes CType throw
            ' InvalidCastException, and an empty RtnArgs makes the index throw.
            bytes = CType(cmd.RtnArgs(0), Byte())
            inputs = bytes

            ' The loop assumes at least 24 bytes; a shorter reply throws IndexOutOfRangeException
            ' here, before NetRequest stores any value.
            For i As Integer = 0 To 23
                ' Each byte is logged at Info level with a 1-based label, so byte 0 appears as
                ' "Value 1" and byte 23 as "Value 24".
                NetTrace.Tracer.Trace(Global.D9111WrapperLib.t.D9111AnaDigIn, TraceLevel.Info, "Value " & i + 1 & ": {0}", inputs(i))
            Next
        End Sub


        ''' <summary>
        ''' Same pattern as ReadInput for the output block: one request keyed by
        ''' VAR_DIGITALOUTPUT_1, with the reply returned ByRef.
        ''' </summary>
        Private Sub ReadOutput(ByVal cmd As CALRAVEL.Nodes.Tasks.TaskCommand, ByRef inputs() As Byte)
            'Lee la entrada
            SimpleReadRequest(VARS_D9111.VAR_DIGITALOUTPUT_1, cmd)
            Dim bytes() As Byte
            ' The reply must again be a Byte() in RtnArgs(0), otherwise CType throws.
            bytes = CType(cmd.RtnArgs(0), Byte())
            inputs = bytes

            ' Eight bytes are required here, one per output; a shorter array throws before
            ' NetRequest stores any output value.
            For i As Integer = 0 To 7
                NetTrace.Tracer.Trace(Global.D9111WrapperLib.t.D9111DigOut, TraceLevel.Info, "Value " & i + 1 & ": {0}", inputs(i))
            Next
        End Sub

        'Helper functions
        'Request para una variable determinada
        Protected Sub SimpleReadRequest(ByVal varID As VARS_D9111, ByVal cmd As TaskCommand)
            'tengo que setear esto para usar netrequest() del driver
            cmd.ProtocolConfig = _vars.ItemFromID(varID).ProtocolConfig

            ' args and cmd name the same command, so the changes below are made to the caller's
            ' command, the one whose RtnArgs ReadInput and ReadOutput read afterwards.
            Dim args As TaskCommand
            args = cmd
            ' Args is emptied so the driver receives exactly one argument, the var id that selects
            ' which block to read; any caller arguments are lost from here on.
            args.Args.Clear()
            args.Args.Add(varID)
            ' The driver is called with an event wrapper built around the command; the reply is
            ' expected in the command's RtnArgs when this returns.
            args.DriverRequest(New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(args))
        End Sub

        Private Sub WriteOutput(ByVal var As VARS_D9111, ByVal out As Boolean, ByVal cmd As TaskCommand)
            ' The event wrapper is built around cmd before its Args are rewritten; the driver sees
            ' the arguments as they stand when DriverRequest runs below.
            Dim task As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs = New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)

            ' num is the zero-based output channel; any id not listed below leaves it at 0, so
            ' that id would drive the first output.
            Dim num As Integer = 0
            ' Maps VAR_DIGITALOUTPUT_1 to 8 onto channels 0 to 7. Example: VAR_DIGITALOUTPUT_3
            ' gives num = 2.
            Select Case var
                Case VARS_D9111.VAR_DIGITALOUTPUT_1
                    num = 0
                Case VARS_D9111.VAR_DIGITALOUTPUT_2
                    num = 1
                Case VARS_D9111.VAR_DIGITALOUTPUT_3
                    num = 2
                Case VARS_D9111.VAR_DIGITALOUTPUT_4
                    num = 3
                Case VARS_D9111.VAR_DIGITALOUTPUT_5
                    num = 4
                Case VARS_D9111.VAR_DIGITALOUTPUT_6
                    num = 5
                Case VARS_D9111.VAR_DIGITALOUTPUT_7
                    num = 6
                Case VARS_D9111.VAR_DIGITALOUTPUT_8
                    num = 7
            End Select

            ' Driver argument layout is [VAR_DIGITALOUTPUT_1, state, channel]; for output 3
            ' switched on this becomes [VAR_DIGITALOUTPUT_1, True, 2]. The first element is always
            ' output 1's id, so the channel number alone selects the output.
            With cmd.Args
                .Clear()
                .Add(VARS_D9111.VAR_DIGITALOUTPUT_1)
                .Add(out)
                .Add(num)
            End With

            'tengo que setear esto para usar netrequest() del driver
            cmd.ProtocolConfig = _vars.ItemFromID(VARS_D9111.VAR_DIGITALOUTPUT_1).ProtocolConfig
            ' Every output write uses VAR_DIGITALOUTPUT_1's ProtocolConfig, so that entry's timing
            ' settings apply to all eight outputs.
            cmd.DriverRequest(task)
        End Sub

        ''' <summary>
        ''' Sends the reset command; the var argument is not consulted, the id is fixed to
        ''' VAR_RESET.
        ''' </summary>
        Private Sub WriteReset(ByVal var As VARS_D9111, ByVal cmd As TaskCommand)
            Dim task As Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs = New Peldedor.Calcara.Threading.Tasks.TaskCommandEventArgs(cmd)
            ' The driver receives a single argument, the reset id, with no value.
            With cmd.Args
                .Clear()
                .Add(VARS_D9111.VAR_RESET)
            End With
            'tengo que setear esto para usar netrequest() del driver
            cmd.ProtocolConfig = _vars.ItemFromID(VARS_D9111.VAR_RESET).ProtocolConfig
            ' Any exception from the driver call propagates to NetRequest, which then skips
            ' storing 0 into the reset var.
            cmd.DriverRequest(task)
        End Sub

        ' -----------------------------------------------------------------------------------
        ' Pedidos sobre la Instancia - Devuelve:   device Window Instance
        ' -----------------------------------------------------------------------------------
        Protected Overrides ReadOnly Property DeviceWindowInstance() As CALRAVEL.Nodes.Devices.iDeviceWindow
            Get
                ' Every read of this property creates and initializes a new fD9111 window bound to
                ' this device, so callers receive a separate instance each time.
                Dim win As CALRAVEL.Nodes.Devices.iDeviceWindow
                win = New fD9111
                win.Init(Me)
                Return win
            End Get
        End Property

        ' -----------------------------------------------------------------------------------
        ' Pedidos sobre la Instancia  - Device tipo 
        ' -----------------------------------------------------------------------------------
        Public Overrides Property Tracing() As Boolean
            Get
                ' Plain get/set over m_bTracing with no side effects.
                Return m_bTracing
            End Get
            Set(ByVal Value As Boolean)
                m_bTracing = Value
            End Set
        End Property

        Public Overrides ReadOnly Property DeviceType() As CALRAVEL.Nodes.Devices.DEVICE_TYPE
            Get
                ' Reported as an analog device even though the var set also holds digital inputs,
                ' digital outputs and a reset command.
                Return DEVICE_TYPE.DEVICE_TYPE_ANALOG
            End Get
        End Property

        Public Overrides ReadOnly Property DeviceModel() As String
            Get
                ' Holds the model text set in Init; before Init runs it is Nothing.
                Return _DeviceModel
            End Get
        End Property

        Public Overrides ReadOnly Property DeviceOrigin() As String
            Get
                ' Holds the origin text set in Init; Nothing before Init.
                Return _DeviceOrigin
            End Get
        End Property

        Public Overrides ReadOnly Property EnumDeviceModel() As Short
            Get
                ' The code assigned in Init; 0 before Init runs.
                Return _enumDeviceModel
            End Get
        End Property

        ''' <summary>
        ''' Builds the device vars in one fixed order: 8 analog high, 8 analog low, 8 digital
        ''' inputs, 8 digital outputs and the reset var, all using the driver's short-operation
        ''' protocol settings. The real and simulated branches create the same ids in the same
        ''' order, and the access flags differ only for outputs and reset.
        ''' </summary>
        Protected Overrides Sub CreateVars(ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
            'Las creo luego de cargar los datos del Dispositivo
            Dim defaultShortOperation, defaultLongOperation As ProtocolConfig
            ' One VarConfig object is shared by every var created below; it is assigned to the
            ' address once, so changing it later affects all of them.
            Dim VarConfig As New CALRAVEL.Nodes.Vars.VarConfig()
            ' Both defaults come from the driver on the grandparent node; only the short-operation
            ' settings are applied to the vars below.
            With Me.Parent.Parent.Driver
                defaultShortOperation = .DefaultShortOperation
                defaultLongOperation = .DefaultLongOperation
            End With

            ' The same TheVarAddress object is rewritten with a new ID and EnumID before each
            ' creation, so each Add or constructor call must be made before the next rewrite.
            Dim var As CALRAVEL.Nodes.Vars.Var
            ' The address's NetConfig.Simulating flag chooses between vars added by the collection
            ' (real hardware) and SimVarAnalog or SimVarDigital instances (simulation).
            If ((TheVarAddress.NetConfig.Simulating = False)) Then

                ' VARIABLES SOPORTADAS  
                ' --------------------

                'Varible utiliza por el datalogger
                VarConfig.DataloggerSupported = False

                '// ********  MODELO DE ADQUISICIÓN DEL HARDWARE ********

                ' Voltages
                TheVarAddress.VarConfig = VarConfig

                ' The string ID is the enum member's name, for example "VAR_ANALOGINPUT_H_1", and
                ' EnumID holds the same member; the read, write and request code looks vars up by
                ' EnumID through _vars.ItemFromID.
                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_1
                var = _vars.Add(Me, TheVarAddress)
                ' Each var copies the driver's short-operation protocol values; SimpleReadRequest,
                ' WriteOutput and WriteReset later put a var's ProtocolConfig onto the command
                ' before calling the driver.
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_2
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_3
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_4
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_5
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_6
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_7
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_8
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_1
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_2
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_3
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_4
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_5
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_6
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_7
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_8
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_1
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_2
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_3
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_4
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_5
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_6
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_7
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_8
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)

                ' Outputs are created like the inputs but then get explicit read and write flags,
                ' since WriteVar and NetRequest set their values.
                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_1
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' SetVarValueOpeSupported is reached through the iVarToDriver interface. All eight
                ' outputs become readable and writable here; inputs keep whatever Add assigned.
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_2
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_3
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_4
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_5
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_6
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_7
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_8
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                ' The reset var is marked write-only, which matches ReadVar rejecting it and
                ' WriteVar accepting it.
                TheVarAddress.ID = VARS_D9111.VAR_RESET.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_RESET
                var = _vars.Add(Me, TheVarAddress)
                var.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                CType(var, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

            Else

                ' VARIABLES SIMULADAS
                ' -------------------

                'Varible utiliza por el datalogger
                VarConfig.DataloggerSupported = False

                ' Analog inputs become SimVarAnalog and every digital var, including outputs and
                ' reset, becomes SimVarDigital.
                Dim vAnalog As SimVarAnalog
                Dim vDigi As SimVarDigital

                '// ********  MODELO DE ADQUISICIÓN DEL HARDWARE ********

                ' Voltages
                TheVarAddress.VarConfig = VarConfig

                ' Unlike the real branch, each simulated var is constructed first and then handed
                ' to _vars.Add, with its ProtocolConfig filled in between.
                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_1
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                ' Order of ProtocolConfig and Add is the reverse of the real branch, but every var
                ' still has its protocol values before the method returns.
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_2
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_3
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_4
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_5
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_6
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_7
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_H_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_H_8
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_1
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_2
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_3
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_4
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_5
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_6
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_7
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_ANALOGINPUT_L_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_ANALOGINPUT_L_8
                vAnalog = New SimVarAnalog(Me, TheVarAddress)
                vAnalog.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vAnalog)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_1
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_2
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_3
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_4
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_5
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_6
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_7
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALINPUT_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALINPUT_8
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_1.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_1
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                ' In simulation the access flags are set after the var is added to the collection,
                ' while in the real branch they are set right after Add returns; the end state is
                ' the same read and write access.
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_2.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_2
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_3.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_3
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_4.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_4
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_5.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_5
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_6.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_6
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_7.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_7
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                TheVarAddress.ID = VARS_D9111.VAR_DIGITALOUTPUT_8.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_DIGITALOUTPUT_8
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_READ Or VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)

                ' Simulated reset var, built like the real one.
                TheVarAddress.ID = VARS_D9111.VAR_RESET.ToString()
                TheVarAddress.EnumID = VARS_D9111.VAR_RESET
                vDigi = New SimVarDigital(Me, TheVarAddress)
                vDigi.ProtocolConfig.GetValuesFrom(defaultShortOperation)
                _vars.Add(vDigi)
                ' Write-only, same as the real reset var, so reads of the reset id are refused in
                ' both modes.
                CType(vDigi, CALRAVEL.Nodes.Vars.Internal.iVarToDriver).SetVarValueOpeSupported(CALRAVEL.Nodes.Vars.VAR_VALUE_SUPPORTED_OPE.VVSO_WRITE)


            End If


        End Sub

        ' -----------------------------------------------------------------------------------
        '   Init
        ' -----------------------------------------------------------------------------------
        '   Init (Create, Attach and Init)
        '        cada device  - que cree las vars que quiera  /   Inicialice funciones de mapping, etc
        '               debe llamar a la InitBase() de la Clase Executer  
        '   No  retorna algo 
        '  ---------------------------------------------------------------------------
        Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, ByVal TheVarAddress As CALRAVEL.Nodes.Vars.VarAddress)
            ' EnumsEx.Value converts enum members to their text form for the model and origin
            ' strings.
            With Peldedor.Adranon.ValueTypes.EnumsEx.Value
                _DeviceModel = .EnumItemToString(DEVICE_MODEL_D9111.DM_D9111)
                ' Fixed numeric model code returned by EnumDeviceModel.
                _enumDeviceModel = 1
                _DeviceOrigin = .EnumItemToString(DEVICE_ORIGIN_D9111.DO_FIELD)
            End With
            ' The model and origin fields are set before InitBase, so they already hold values if
            ' the base initialization reads them.
            InitBase(TheParent, TheVarAddress)


            ' The display name is "D9111 " followed by the address's friendly form, and is set
            ' only after InitBase has run.
            Me.Name = "D9111 " & TheVarAddress.FullFriendlyAddress
        End Sub

        ' -----------------------------------------------------------------------------------
        '   Terminate
        ' ---------------
        '   No    retorna algo 
        '  ---------------------------------------------------------------------------
        Protected Overrides Sub Terminate()
        End Sub

    End Class
End Namespace
