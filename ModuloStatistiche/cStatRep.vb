''' <summary>
''' Plain data holders for one set of summary statistics: minimum, maximum, sample count, mean,
''' standard deviation and variance. cStatRep keeps them as numbers and cStatRepStr keeps the same
''' six figures as strings. Each property only stores and returns its backing field, with no
''' calculation or validation.
''' </summary>
Public Class cStatRep
    Private mMinimo As Double
    Property Minimo() As Double
        Get
            Return mMinimo
        End Get
        Set(ByVal value As Double)
            mMinimo = value
        End Set
    End Property

    Private mMassimo As Double
    Property Massimo() As Double
        Get
            Return mMassimo
        End Get
        Set(ByVal value As Double)
            mMassimo = value
        End Set
    End Property

    ''' <summary>
    ''' The count is a Long rather than a Double, so it holds only whole numbers, but the setter
    ''' accepts zero or negative values without checking them.
    ''' </summary>
    Private mNumeroCampioni As Long
    Property NumeroCampioni() As Long
        Get
            Return mNumeroCampioni
        End Get
        Set(ByVal value As Long)
            mNumeroCampioni = value
        End Set
    End Property

    Private mMedia As Double
    Property Media() As Double
        Get
            Return mMedia
        End Get
        Set(ByVal value As Double)
            mMedia = value
        End Set
    End Property

    ''' <summary>
    ''' Standard deviation and variance are set separately, and nothing here keeps one equal to the
    ''' square root of the other, so a caller that changes one must update the other too.
    ''' </summary>
    Private mDeviazioneStandard As Double
    Property DeviazioneStandard() As Double
        Get
            Return mDeviazioneStandard
        End Get
        Set(ByVal value As Double)
            mDeviazioneStandard = value
        End Set
    End Property

    Private mVarianza As Double
    Property Varianza() As Double
        Get
            Return mVarianza
        End Get
        Set(ByVal value As Double)
            mVarianza = value
        End Set
    End Property
End Class

''' <summary>
''' Holds the same six figures as text, so a caller can store values already formatted for display;
''' nothing converts between this class and cStatRep.
''' </summary>
Public Class cStatRepStr
    Private mMinimo As String
    Property Minimo() As String
        Get
            Return mMinimo
        End Get
        Set(ByVal value As String)
            mMinimo = value
        End Set
    End Property

    Private mMassimo As String
    Property Massimo() As String
        Get
            Return mMassimo
        End Get
        Set(ByVal value As String)
            mMassimo = value
        End Set
    End Property

    ''' <summary>
    ''' Even the sample count is a String here, so it can hold any text, and it stays Nothing until
    ''' it is set.
    ''' </summary>
    Private mNumeroCampioni As String
    Property NumeroCampioni() As String
        Get
            Return mNumeroCampioni
        End Get
        Set(ByVal value As String)
            mNumeroCampioni = value
        End Set
    End Property

    Private mMedia As String
    Property Media() As String
        Get
            Return mMedia
        End Get
        Set(ByVal value As String)
            mMedia = value
        End Set
    End Property

    Private mDeviazioneStandard As String
    Property DeviazioneStandard() As String
        Get
            Return mDeviazioneStandard
        End Get
        Set(ByVal value As String)
            mDeviazioneStandard = value
        End Set
    End Property

    Private mVarianza As String
    Property Varianza() As String
        Get
            Return mVarianza
        End Get
        Set(ByVal value As String)
            mVarianza = value
        End Set
    End Property
End Class
