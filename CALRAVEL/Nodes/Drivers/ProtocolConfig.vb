Namespace Nodes.Drivers

    ''' <summary>
    ''' Timing of one request: read timeout, retries, wait after a write and pause between
    ''' requests, all in milliseconds except Retry.
    ''' </summary>
    <Serializable()> Public Class ProtocolConfigTimeouts
        Public Property ReadTimeoutMsecs As Integer = 1000
        Public Property Retry As Integer = 3
        Public Property WriteCompleteMsecs As Integer = 0
        Public Property BetweenRequestsMsecs As Integer = 0
    End Class

    ''' <summary>
    ''' Protocol settings of a var or a driver default. Tasks work on a Clone, so later changes
    ''' do not reach a queued task.
    ''' </summary>
    <Serializable()> Public Class ProtocolConfig
        Private ReadOnly _timeouts As New ProtocolConfigTimeouts

        Public ReadOnly Property Timeouts As ProtocolConfigTimeouts
            Get
                Return _timeouts
            End Get
        End Property

        Public Sub GetValuesFrom(ByVal source As ProtocolConfig)
            _timeouts.ReadTimeoutMsecs = source.Timeouts.ReadTimeoutMsecs
            _timeouts.Retry = source.Timeouts.Retry
            _timeouts.WriteCompleteMsecs = source.Timeouts.WriteCompleteMsecs
            _timeouts.BetweenRequestsMsecs = source.Timeouts.BetweenRequestsMsecs
        End Sub

        Public Function Clone() As ProtocolConfig
            Dim pc As New ProtocolConfig
            pc.GetValuesFrom(Me)
            Return pc
        End Function
    End Class

    ''' <summary>
    ''' Bytes received from a port or a simulator.
    ''' </summary>
    Public Class NetDataReceivedEventArgs
        Inherits EventArgs

        Private ReadOnly _data As Byte()

        Public Sub New(ByVal data As Byte())
            _data = data
        End Sub

        Public ReadOnly Property Data As Byte()
            Get
                Return _data
            End Get
        End Property
    End Class

End Namespace
