Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.Tasks

' A node, driver and device of a test library: the device keeps its values in memory and has
' three vars, "1" (42), "2" (7) and "3" with datalogger support.
Public Class TestNode
    Inherits Node

    ''' <summary>
    ''' Init creates a new TestDriver and a new TestDevices collection on each call, so no two nodes
    ''' share a driver or a device list.
    ''' </summary>
    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Nodes, ByVal TheNetConfig As NetConfig)
        InitBase(TheParent, TheNetConfig, New TestDriver, New TestDevices)
    End Sub

    ''' <summary>
    ''' A var is queued for polling only when its device has Monitor set, its VarMon is VM_CHANGED,
    ''' its polled value is old and no read is already requested. The ReadRequested check keeps a
    ''' second poll task from being queued for a var while one is pending. Vars with any other
    ''' VarMon mode are never queued here.
    ''' </summary>
    Protected Overrides Sub PollDevices()
        For Each dev As Device In Devices
            If dev.Monitor Then
                For Each v As Var In dev.Vars
                    If v.VarMon = VAR_MON.VM_CHANGED AndAlso v.PolledValueIsOld AndAlso Not v.ReadRequested Then
                        TaskAdd(New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_POLL_VAR, dev, v, Nothing), TASK_PRIORITY.TASK_PRIORITY_NORMAL)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Error handling for executed tasks is left to ProcessDefaultTaskError; no further result
    ''' handling is done here.
    ''' </summary>
    Protected Overrides Sub TaskExecuted(ByVal te As CALRAVEL.Nodes.Tasks.TaskExecution)
        ProcessDefaultTaskError(te)
    End Sub

    Public Overrides Property Tracing As Boolean

    Protected Overrides Sub NodeOnline(ByVal online As Boolean)
    End Sub

    Protected Overrides Sub Terminate()
    End Sub
End Class

Public Class TestDriver
    Inherits Driver

    ''' <summary>
    ''' Connect returns True without opening any port, so a node using this driver can go online
    ''' with no real connection.
    ''' </summary>
    Public Overrides Function Connect() As Boolean
        Return True
    End Function

    Public Overrides Sub Disconnect()
    End Sub

    ''' <summary>
    ''' The driver answers no request itself; TestDevice overrides NetRequest and serves commands
    ''' from its Memory.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)
    End Sub

    Public Overrides Sub Init(ByVal TheParent As Node, ByVal TheNetConfig As NetConfig)
        InitBase(TheParent, TheNetConfig)
    End Sub

    Protected Overrides Sub Terminate()
    End Sub
End Class

Public Class TestDevices
    Inherits CALRAVEL.Nodes.Devices.Devices

    ''' <summary>
    ''' Adding several vars of one device address returns the same TestDevice, so that device holds
    ''' all of them. A new device is initialised with the address before it is added to the base
    ''' collection.
    ''' </summary>
    Public Overrides Function Add(ByVal TheVarAddress As VarAddress) As Device
        If Contains(TheVarAddress.DeviceAddress) Then Return Item(TheVarAddress.DeviceAddress)
        Dim dev As New TestDevice
        dev.Init(Me, TheVarAddress)
        MyBase.Add(dev)
        Return dev
    End Function

    Public Overrides Sub Init(ByVal TheParent As Node)
        InitBase(TheParent)
    End Sub
End Class

Public Class TestDevice
    Inherits Device

    ''' <summary>
    ''' Counts every NetRequest call, reads and writes alike, so a test can see how many requests
    ''' reached the device.
    ''' </summary>
    Public Requests As Integer
    ''' <summary>
    ''' The keys match the EnumID values set in CreateVars. NetRequest reads and writes through
    ''' them, so a read of an EnumID that is not a key raises KeyNotFoundException, while a write
    ''' adds the key.
    ''' </summary>
    Public Memory As New Dictionary(Of Short, Object) From {{1, 42}, {2, 7}, {3, 0}}

    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Devices.Devices, ByVal TheVarAddress As VarAddress)
        InitBase(TheParent, TheVarAddress)
    End Sub

    ''' <summary>
    ''' One VarAddress object is reused for all three vars. Its VarConfig, ID and EnumID are set for
    ''' the current id just before that var is created, and each pass gets a new VarConfig. Only id
    ''' 3 has DataloggerSupported set.
    ''' </summary>
    Protected Overrides Sub CreateVars(ByVal TheVarAddress As VarAddress)
        For id As Short = 1 To 3
            Dim cfg As New VarConfig
            cfg.DataloggerSupported = (id = 3)
            TheVarAddress.VarConfig = cfg
            TheVarAddress.ID = id.ToString()
            TheVarAddress.EnumID = id
            ' With a simulating NetConfig the vars are SimVarAnalog objects rather than the
            ' collection's own var type.
            If TheVarAddress.NetConfig.Simulating Then
                _vars.Add(New CALRAVEL.Simulate.SimVarAnalog(Me, TheVarAddress))
            Else
                _vars.Add(Me, TheVarAddress)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Two tasks are linked only when both point to the same Var object (reference comparison with
    ''' Is) and neither is a set. A write is never linked with any other task.
    ''' </summary>
    Protected Overrides Function ReadTasksAreLinked(ByVal task1 As CALRAVEL.Nodes.Tasks.Task, ByVal task2 As CALRAVEL.Nodes.Tasks.Task) As Boolean
        Return task1.Command.Var Is task2.Command.Var AndAlso
            task1.Command.Action <> CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_SET_VAR AndAlso
            task2.Command.Action <> CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_SET_VAR
    End Function

    ''' <summary>
    ''' Reads are queued at normal priority and writes at high priority. Any args are copied into
    ''' the task's command by TestTask.
    ''' </summary>
    Protected Overrides Function ReadVar(ByVal var As Var, ByVal args As ArrayList) As TaskAsyncResult
        Return TaskAdd(New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_GET_VAR, Me, var, args), TASK_PRIORITY.TASK_PRIORITY_NORMAL)
    End Function

    Protected Overrides Function WriteVar(ByVal var As Var, ByVal args As ArrayList) As TaskAsyncResult
        Return TaskAdd(New TestTask(CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_SET_VAR, Me, var, args), TASK_PRIORITY.TASK_PRIORITY_HIGH)
    End Function

    Protected Overrides Sub VarIsChanged(ByVal var As Var, ByVal reason As VAR_CHANGED_REASON)
    End Sub

    ''' <summary>
    ''' Each request increments Requests. A set stores Args(0) in Memory under the var's EnumID and
    ''' reports it as the var's value, so a set with empty Args throws from the ArrayList indexer.
    ''' Any other action appends the stored value to RtnArgs and reports it. For example, a get on
    ''' var "2" that has not been written returns 7.
    ''' </summary>
    Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)
        Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)
        Requests += 1
        If cmd.Action = CALRAVEL.Nodes.Tasks.TASK_ACTION.TA_SET_VAR Then
            Memory(cmd.Var.Address.EnumID) = cmd.Args(0)
            SetVarValueByNetRequest(cmd.Var, cmd.Args(0))
        Else
            cmd.RtnArgs.Add(Memory(cmd.Var.Address.EnumID))
            SetVarValueByNetRequest(cmd.Var.Address.EnumID, Memory(cmd.Var.Address.EnumID))
        End If
    End Sub

    ''' <summary>
    ''' Each Get builds and initialises a new TestWindow for this device; no window is cached.
    ''' </summary>
    Protected Overrides ReadOnly Property DeviceWindowInstance As iDeviceWindow
        Get
            Dim w As iDeviceWindow = New TestWindow
            w.Init(Me)
            Return w
        End Get
    End Property

    Protected Overrides Sub Terminate()
    End Sub

    Public Overrides Property Tracing As Boolean

    ''' <summary>
    ''' DeviceType, DeviceModel, DeviceOrigin and EnumDeviceModel return fixed values, so every
    ''' TestDevice reports the same identity.
    ''' </summary>
    Public Overrides ReadOnly Property DeviceType As DEVICE_TYPE
        Get
            Return DEVICE_TYPE.DEVICE_TYPE_ANALOG
        End Get
    End Property

    Public Overrides ReadOnly Property DeviceModel As String
        Get
            Return "DM_TEST"
        End Get
    End Property

    Public Overrides ReadOnly Property DeviceOrigin As String
        Get
            Return "DO_FIELD"
        End Get
    End Property

    Public Overrides ReadOnly Property EnumDeviceModel As Short
        Get
            Return 1
        End Get
    End Property
End Class

Public Class TestCommand
    Inherits CALRAVEL.Nodes.Tasks.TaskCommand

    ''' <summary>
    ''' The driver is taken from the node that owns the device's collection. A device with no parent
    ''' collection gets Nothing as its driver.
    ''' </summary>
    Public Sub New(ByVal device As Device, ByVal var As Var)
        MyBase.New(If(device.Parent Is Nothing, Nothing, device.Parent.Parent.Driver), device, var, False)
    End Sub
End Class

Public Class TestTask
    Inherits CALRAVEL.Nodes.Tasks.Task

    ''' <summary>
    ''' The action is set after the base constructor has stored the command. Args are appended to
    ''' Command.Args, and a Nothing args leaves them empty.
    ''' </summary>
    Public Sub New(ByVal action As CALRAVEL.Nodes.Tasks.TASK_ACTION, ByVal device As Device, ByVal var As Var, ByVal args As ArrayList)
        MyBase.New(New TestCommand(device, var))
        Command.Action = action
        If args IsNot Nothing Then Command.Args.AddRange(args)
    End Sub

    ''' <summary>
    ''' For a read this gives "Test TA_GET_VAR".
    ''' </summary>
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Test " & Command.Action.ToString()
        End Get
    End Property
End Class

Public Class TestWindow
    Inherits DeviceWindow

    ''' <summary>
    ''' While KeepOpen is True, every FormClosing is cancelled and the window stays open; when it is
    ''' False the window closes normally.
    ''' </summary>
    Public KeepOpen As Boolean

    Private Sub TestWindow_FormClosing(ByVal sender As Object, ByRef e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = KeepOpen
    End Sub
End Class
