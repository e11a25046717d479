''' <summary>
''' Holds one maintenance intervention in print-ready form. Every field is text except
''' ValiditaCalibrazione, which stays an Integer, so dates, probe type, intervention type and the
''' altered-calibration flag must be converted to strings before they are assigned. It has the same
''' fields as cManut except Num, and it implements neither IMyCollObj, Key nor Clone. Each property
''' only stores and returns what it is given, with no conversion or checks.
''' </summary>
Public Class cManutStampa
    Private mTempoInizio As String
    Private mTempoFine As String
    Private mTipoSonda As String
    Private mID As String
    Private mTipoIntervento As String
    Private mCalibrazioneAlterata As String
    Private mValiditaCalibrazione As Integer
    Private mUtente As String
    Private mNote As String

    Public Property [TempoInizio]() As String
        Get
            Return mTempoInizio
        End Get
        Set(ByVal value As String)
            mTempoInizio = value
        End Set
    End Property
    Public Property [TempoFine]() As String
        Get
            Return mTempoFine
        End Get
        Set(ByVal value As String)
            mTempoFine = value
        End Set
    End Property
    Public Property [TipoSonda]() As String
        Get
            Return mTipoSonda
        End Get
        Set(ByVal value As String)
            mTipoSonda = value
        End Set
    End Property
    Public Property [ID]() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property
    Public Property [TipoIntervento]() As String
        Get
            Return mTipoIntervento
        End Get
        Set(ByVal value As String)
            mTipoIntervento = value
        End Set
    End Property
    Public Property CalibrazioneAlterata() As String
        Get
            Return mCalibrazioneAlterata
        End Get
        Set(ByVal value As String)
            mCalibrazioneAlterata = value
        End Set
    End Property
    Public Property ValiditaCalibrazione() As Integer
        Get
            Return mValiditaCalibrazione
        End Get
        Set(ByVal value As Integer)
            mValiditaCalibrazione = value
        End Set
    End Property
    Public Property Utente() As String
        Get
            Return mUtente
        End Get
        Set(ByVal value As String)
            mUtente = value
        End Set
    End Property
    Public Property Note() As String
        Get
            Return mNote
        End Get
        Set(ByVal value As String)
            mNote = value
        End Set
    End Property

End Class
