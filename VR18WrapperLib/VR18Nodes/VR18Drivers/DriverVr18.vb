' Serves VR18 task commands for the node. NetRequest uses a VR18 object to read one whole block of
' values, chosen by the variable code in the command's first argument, and returns the block as a
' single array in RtnArgs. Connect and Disconnect only switch status flags. Each request builds
' its own VR18 object from the port address and the command's protocol timeouts. In simulation
' mode a request returns at once and touches neither the network nor RtnArgs.
Imports System

Imports System.Net
Imports System.Net.Sockets

Imports Peldedor.Calcara.ApplicationBlocks.ApplicationLoggingNet.Services
Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Tasks

Imports CALRAVEL
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes.Drivers
Imports CALRAVEL.Nodes.Tasks
Imports CALRAVEL.Nodes.Vars
Imports System.Threading

Imports VR18WrapperLib.VR18Nodes.VR18Devices

Namespace VR18Nodes.VR18Drivers
    ''' <summary>
    ''' Implementazione del driver a comodo per il VR18
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DriverVR18
        Inherits Driver

#Region "Fields"
        Private _connected As Boolean
        Private _portInitialized As Boolean
#End Region 'Fields

#Region "Constructors"
        Public Sub New()

            _connected = False
            _portInitialized = False
        End Sub

#End Region 'Constructors

#Region "Public Methods"
        ''' <summary>
        ''' Implementa un driver virtuale.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub NetRequest(ByVal args As TaskCommandEventArgs)
            Dim cmd As CALRAVEL.Nodes.Tasks.TaskCommand


            ' *******************************
            ' *******************************
            ' NetRequest solo se non siamo in mode simulazione
            ' *******************************
            ' *******************************

            If (_config.Simulating) Then
                Return
            End If

            cmd = CType(args.Command, CALRAVEL.Nodes.Tasks.TaskCommand)

            ' ****************************
            ' Effettua la richiesta sulla rete

            Dim VR18Counter As New VR18

            Dim Val_16 As UInt16()
            Dim Val_Float As Single()

            ' Azzeramento covariata per controllo percentuale
            Dim total_Mux As Single() = New Single(0) {}
            total_Mux(0) = 0

            ' Azzeramento covariata Val_16
            Dim total_InDig As UInt16() = New UInt16(0) {}
            total_InDig(0) = 0


            Val_Float = total_Mux
            Val_16 = total_InDig

            ' Assegnazione indirizzo IP VR18
            VR18Counter.RemoteHost() = IPAddress.Parse(cmd.Var.Address.NetConfig.Port.Address.Substring(0, cmd.Var.Address.NetConfig.Port.Address.IndexOf(":")))


            ' Assegnazione time out 
            VR18Counter.Timeout = cmd.ProtocolConfig.Timeouts.ReadTimeoutMsecs()

            ' Assegnazione numero di tentativi
            VR18Counter.NumRetry = cmd.ProtocolConfig.Timeouts.Retry()

            ' Args(0) selects which block is read. A code outside the three cases below reads
            ' nothing, and RtnArgs is then cleared and left empty.
            Dim _VARIABLE_VR18 As VARS_VR18 = CType(cmd.Args(0), VARS_VR18)

            Select Case _VARIABLE_VR18

                Case VARS_VR18.VAR_ANALOGINPUT_1 ' variable analog

                    ' Load analog data and save in int array
                    If VR18Counter.ReadAllAnalog = True Then
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_SUCCESS : _errDescr = ""
                        ' The block holds 36 analog values, at indices 0 to 35.
                        ReDim Val_Float(35)
                        Dim app As Integer
                        For app = 0 To 35
                            Val_Float(app) = VR18Counter.ActValue(app)
                        Next

                    Else
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                        _errDescr = VR18Counter.ExMessage

                        ' A failed read sets the error fields and aborts the request here, so
                        ' RtnArgs keeps whatever it held before.
                        Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
                        ' CW_SDAC_ERR_DRIVER_COMMUNICATION_FAILURE 
                    End If

                Case VARS_VR18.VAR_TOTALIZER_1 ' variable analog

                    ' Load analog data and save in int array
                    If VR18Counter.ReadAllTotAndCount = True Then
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_SUCCESS : _errDescr = ""
                        ' The block holds 24 values, with totalizers at 0 to 17 and the six
                        ' counters at 18 to 23.
                        ReDim Val_Float(23)
                        Dim app As Integer
                        For app = 0 To 17
                            Val_Float(app) = VR18Counter.TotalizerValue(app)
                        Next
                        For app = 0 To 5
                            Val_Float(app + 18) = VR18Counter.CounterValue(app)
                        Next

                    Else
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                        _errDescr = VR18Counter.ExMessage

                        Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
                        ' CW_SDAC_ERR_DRIVER_COMMUNICATION_FAILURE 
                    End If

                Case VARS_VR18.VAR_DIGITALINPUT_1 ' variable digitali

                    ' Load analog data and save in int array
                    If VR18Counter.ReadAllDigital = True Then
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_SUCCESS : _errDescr = ""
                        ' The block holds 72 words, with digital inputs at 0 to 35 and digital
                        ' outputs at 36 to 71, so output n is found at index 36 + n.
                        ReDim Val_16(71)
                        Dim app As Integer
                        For app = 0 To 35
                            Val_16(app) = VR18Counter.DigitalInput(app)
                            Val_16(36 + app) = VR18Counter.DigitalOutput(app)
                        Next

                    Else
                        _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT
                        _errDescr = VR18Counter.ExMessage
                        ' CW_SDAC_ERR_DRIVER_COMMUNICATION_FAILURE 
                        Throw New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_TIMEOUT)
                    End If

            End Select

            ' Earlier results are replaced rather than appended, so after a successful read the
            ' block is at RtnArgs(0).
            cmd.RtnArgs.Clear()
            Select Case _VARIABLE_VR18

                Case VARS_VR18.VAR_ANALOGINPUT_1 ' variable analog
                    cmd.RtnArgs.Add(Val_Float)

                Case VARS_VR18.VAR_TOTALIZER_1 ' variable analog
                    cmd.RtnArgs.Add(Val_Float)
                Case VARS_VR18.VAR_DIGITALINPUT_1 ' variable digitali
                    cmd.RtnArgs.Add(Val_16)
            End Select

        End Sub

        ''' <summary>
        ''' Performs no I/O, so it succeeds unless setting the fields throws, and _netWorking stays
        ''' False.
        ''' </summary>
        Public Overrides Function Connect() As Boolean
            Try
                _connected = True
                _netWorking = False
                Return True
            Catch ex As Exception
                Peldedor.Galvalia.NetTrace.Tracer.Trace(t.VR18Driver, TraceLevel.Error, ex.Message)

                _errNumber = CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_CONNECTION
                _errDescr = ex.Message
                Disconnect()
                Return False
            End Try
        End Function


        Public Overrides Sub Disconnect()
            _netWorking = False
            _connected = False
        End Sub

        ''' <summary>
        ''' Inizializza la classe.
        ''' </summary>
        ''' <param name="TheParent"></param>
        ''' <param name="TheNetConfig"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Init(ByVal TheParent As Node, _
                        ByVal TheNetConfig As NetConfig)
            MyBase.InitBase(TheParent, TheNetConfig)

            ' These are only defaults: short operations retry 3 times and long operations 10
            ' times, each with a 1000 ms read timeout. NetRequest uses whatever ProtocolConfig the
            ' command carries.
            With _defaultShortOperation.Timeouts
                .Retry = 3
                .ReadTimeoutMsecs = 1000
            End With

            With _defaultLongOperation.Timeouts
                .Retry = 10
                .ReadTimeoutMsecs = 1000
            End With

        End Sub
#End Region ' Public Methods

#Region "Private Methods"
        Protected Overrides Sub Terminate()
            Disconnect()
        End Sub
#End Region 'Private Methods

    End Class

End Namespace
