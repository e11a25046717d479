''' <summary>
''' An input with its latest reading, as the main program and the web pages hold it.
''' </summary>
<Serializable()> _
Public Class cMainIngresso
    Inherits cIngresso

    Private mAnalogValue As Single
    Private mDigitalValue As Byte
    Private mComResult As Integer = 1
    Private mValido As Boolean
    Private mUltimoScarico As Date

    Public Property AnalogValue() As Single
        Get
            Return mAnalogValue
        End Get
        Set(ByVal value As Single)
            mAnalogValue = value
        End Set
    End Property
    Public Property DigitalValue() As Byte
        Get
            Return mDigitalValue
        End Get
        Set(ByVal value As Byte)
            mDigitalValue = value
        End Set
    End Property
    ''' <summary>
    ''' 0 is a good reading; any other value is the driver's error code (1 = never read).
    ''' </summary>
    Public Property ComResult() As Integer
        Get
            Return mComResult
        End Get
        Set(ByVal value As Integer)
            mComResult = value
        End Set
    End Property
    Public Property Valido() As Boolean
        Get
            Return mValido
        End Get
        Set(ByVal value As Boolean)
            mValido = value
        End Set
    End Property
    ''' <summary>
    ''' Time of the last data-logger download; Date.MinValue when never downloaded.
    ''' </summary>
    Public Property UltimoScarico() As Date
        Get
            Return mUltimoScarico
        End Get
        Set(ByVal value As Date)
            mUltimoScarico = value
        End Set
    End Property

End Class
