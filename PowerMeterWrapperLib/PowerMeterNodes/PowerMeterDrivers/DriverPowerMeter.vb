' Executes power meter read tasks for the node: each request creates a PowerMeter object, points
' it at the host taken from the port address, and returns the readings in the task's return
' arguments. Connect and Disconnect only set flags and do no network work. Init sets the default
' retry counts and read timeouts for short and long operations.
Option Explicit On
Imports System.Net
Imports Peldedor.Galvalia
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Vars
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Exceptions
Imports PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices
Imports Peldedor.Adranon.ValueTypes
Imports Peldedor.Calcara.Threading.Tasks

Namespace PowerMeterNodes.PowerMeterDrivers
Public Class DriverPowerMeter
    Inherits CALRAVEL.Nodes.Drivers.Driver


    Private _connected As Boolean = False
    Private _portInitialized As Boolean = False

    Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)


        Dim iData As Integer
        Dim taskCmd As CALRAVEL.Nodes.Tasks.TaskCommand = Nothing

        ' While simulating, the request returns with no reading and RtnArgs untouched.
        If _config.Simulating Then
            Exit Sub
        End If

        taskCmd = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)
        With New PowerMeter
            Dim processValues(0) As Single
            Dim FanTC(0) As UShort

            ' The host is the text before the first colon in the port address; with no colon
            ' IndexOf returns -1 and Substring throws.
            .RemoteHost = IPAddress.Parse(taskCmd.Var.Address.NetConfig.Port.Address.Substring(0, taskCmd.Var.Address.NetConfig.Port.Address.IndexOf(":")))
            .Timeout = taskCmd.ProtocolConfig.Timeouts.ReadTimeoutMsecs
            .NumRetry = taskCmd.ProtocolConfig.Timeouts.Retry


            ' Args(0) of the command carries the VARS_POWERMETER member the task asks for.
            Dim requestedVar As PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices.VARS_POWERMETER = CType(CType(taskCmd, Peldedor.Calcara.Threading.Tasks.TaskCommand).Args(0), PowerMeterWrapperLib.PowerMeterNodes.PowerMeterDevices.VARS_POWERMETER)

            Select Case requestedVar
                Case VARS_POWERMETER.VAR_LINEVOLTAGE_IN1

                    ' Only VAR_LINEVOLTAGE_IN1 triggers a read, which fetches all process values;
                    ' the 36 entries at indices 0-35 are copied out. On failure the error is
                    ' recorded with the PowerMeter message and a timeout exception ends the
                    ' request.
                    If .ReadAllProcessValue = True Then

                        _errNumber = CALRAVEL_ERR.ERR_SUCCESS
                        _errDescr = ""

                        ReDim Preserve processValues(35)
                        For iData = 0 To 35
                            processValues(iData) = .MainProcessValue(iData)
                        Next
                    Else
                        'errore
                        _errNumber = CALRAVEL_ERR.ERR_DRIVER_TIMEOUT

                        _errDescr = .ExMessage

                        Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
                    End If
            End Select
            ' RtnArgs is cleared for every request, so any other var ends with no return values;
            ' VAR_LINEVOLTAGE_IN1 returns the whole 36-value array as one argument.
            CType(taskCmd, Peldedor.Calcara.Threading.Tasks.TaskCommand).RtnArgs.Clear()

            Select Case requestedVar
                Case VARS_POWERMETER.VAR_LINEVOLTAGE_IN1
                    CType(taskCmd, Peldedor.Calcara.Threading.Tasks.TaskCommand).RtnArgs.Add(processValues)
            End Select
        End With
    End Sub

    Public Overrides Function Connect() As Boolean
        Dim bRet As Boolean
        Try
            _connected = True
            _netWorking = False
            bRet = True
        Catch ex As Exception
            NetTrace.Tracer.Trace(t.PowerMeterDriver, TraceLevel.Error, _
                ex.Message)
            _errNumber = CALRAVEL_ERR.ERR_DRIVER_CONNECTION
            _errDescr = ex.Message
            Me.Disconnect()
            bRet = False
        End Try
        Return bRet
    End Function

    Public Overrides Sub Disconnect()
        _netWorking = False
        _connected = False
    End Sub

    Public Overrides Sub Init(ByVal TheParent As CALRAVEL.Nodes.Node, _
                                ByVal TheNetConfig As CALRAVEL.Nodes.Drivers.NetConfig)

        MyBase.InitBase(TheParent, TheNetConfig)
        ' Short operations get 3 retries and long ones 10, both with 1000 ms read timeouts;
        ' NetRequest takes its timeout and retry count from the command's ProtocolConfig.
        With _defaultShortOperation.Timeouts
            .Retry = 3
            .ReadTimeoutMsecs = 1000
        End With

        With _defaultLongOperation.Timeouts
            .Retry = 10
            .ReadTimeoutMsecs = 1000
        End With
    End Sub

    Protected Overrides Sub Terminate()
        Me.Disconnect()
    End Sub

End Class
End Namespace
