' Holds one maintenance intervention on a probe: its time span, probe type and ID, kind of
' intervention, calibration details, user name and notes. Key returns Num, so the collection
' indexes interventions by sequence number. Every field is a value type or a String, so the
' memberwise Clone gives a copy that shares no state with the original.
Imports ClassiBase

Public Class cManut
    Implements IMyCollObj(Of Integer)

    Private mNum As Integer
    Private mTempoInizio As Date
    Private mTempoFine As Date
    Private mTipoSonda As VariabiliGlobali.TIPO_SONDA
    Private mID As String
    Private mTipoIntervento As TIPO_INTERVENTO

    Private mCalibrazioneAlterata As Boolean
    Private mValiditaCalibrazione As Integer

    Private mUtente As String
    Private mNote As String

    Public Property [Num]() As Integer
        Get
            Return mNum
        End Get
        Set(ByVal value As Integer)
            mNum = value
        End Set
    End Property
    Public Property [TempoInizio]() As Date
        Get
            Return mTempoInizio
        End Get
        Set(ByVal value As Date)
            mTempoInizio = value
        End Set
    End Property
    Public Property [TempoFine]() As Date
        Get
            Return mTempoFine
        End Get
        Set(ByVal value As Date)
            mTempoFine = value
        End Set
    End Property
    Public Property [TipoSonda]() As VariabiliGlobali.TIPO_SONDA
        Get
            Return mTipoSonda
        End Get
        Set(ByVal value As VariabiliGlobali.TIPO_SONDA)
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
    Public Property [TipoIntervento]() As TIPO_INTERVENTO
        Get
            Return mTipoIntervento
        End Get
        Set(ByVal value As TIPO_INTERVENTO)
            mTipoIntervento = value
        End Set
    End Property
    Public Property CalibrazioneAlterata() As Boolean
        Get
            Return mCalibrazioneAlterata
        End Get
        Set(ByVal value As Boolean)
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

#Region "INTERFACE IMPLEMENTATION"

    ''' <summary>
    ''' Key for the collection. Num has to be unique within one collection and be set before
    ''' insertion.
    ''' </summary>
    Public ReadOnly Property Key() As Integer Implements ClassiBase.IMyCollObj(Of Integer).Key
        Get
            Return mNum
        End Get
    End Property

    ''' <summary>
    ''' Satisfies the interface by returning the typed Clone as Object.
    ''' </summary>
    Private Function IMyCollObj_Clone() As Object Implements IMyCollObj(Of Integer).Clone
        Return Me.Clone
    End Function
#End Region

    ''' <summary>
    ''' A shallow copy is enough here, because no field refers to a mutable object.
    ''' </summary>
    Public Function Clone() As cManut
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' The first two kinds come from scheduled deadlines, as their comments say. The values are
    ''' fixed integers, so changing them alters anything stored as a number.
    ''' </summary>
    Public Enum TIPO_INTERVENTO As Integer
        TI_MANUT_PROG = 0       'da scadenze
        TI_CALIBR_PROG = 1      'da scadenze
        TI_MANUT_STR = 2
        TI_CALIBR_STR = 3
        TI_RIPAR = 4
    End Enum

End Class
