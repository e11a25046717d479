Namespace Datalogger

    ''' <summary>
    ''' A block of timed samples read from a datalogger: a FIFO of DLEntry, with the time of its
    ''' start and the sampling interval of its entries.
    ''' </summary>
    <Serializable()> _
    Public Class DLBlock
        Inherits Queue(Of DLEntry)

        Private mStartTime As Date
        Private mInterval As Double

        Public Sub New(ByVal StartTime As Date, ByVal Interval As Double)
            mStartTime = StartTime
            mInterval = Interval
        End Sub

        ' copia del blocco: stesse voci, stesso inizio e intervallo
        Public Sub New(ByVal Block As DLBlock)
            MyBase.New(Block)
            mStartTime = Block.StartTime
            mInterval = Block.Interval
        End Sub

        Public ReadOnly Property StartTime() As Date
            Get
                Return mStartTime
            End Get
        End Property

        Public ReadOnly Property Interval() As Double
            Get
                Return mInterval
            End Get
        End Property

        ''' <summary>
        ''' True while at least one entry is left to Dequeue.
        ''' </summary>
        Public Function Read() As Boolean
            Return Count > 0
        End Function
    End Class

    ''' <summary>
    ''' One sample: its time and value.
    ''' </summary>
    <Serializable()> _
    Public Class DLEntry
        Private mTime As Date
        Private mValue As Object

        Public Sub New(ByVal Time As Date, ByVal Value As Object)
            mTime = Time
            mValue = Value
        End Sub

        Public ReadOnly Property Time() As Date
            Get
                Return mTime
            End Get
        End Property

        Public ReadOnly Property Value() As Object
            Get
                Return mValue
            End Get
        End Property
    End Class

End Namespace
