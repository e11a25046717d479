''' <summary>
''' Three plain data holders for probe upkeep: cScadenza records a maintenance or calibration
''' deadline for one probe, identified by probe type and ID; cStato records one setting of a probe's
''' maintenance, calibration or enabled flag, with the user and time; cStatoStampa carries cStato's
''' data except Num, all as strings. The first two implement IMyCollObj(Of Integer) by returning Num
''' as Key, so Num is their identity in any keyed collection, and each has a typed Clone that its
''' private ICloneable.Clone forwards to. No setter validates anything; each stores what it
''' receives.
''' </summary>
Public Class cScadenza
    Implements ClassiBase.IMyCollObj(Of Integer)
    Implements ICloneable

    ''' <summary>
    ''' Values take the integers 0 and 1 in declaration order, so reordering them changes the number
    ''' behind each kind of deadline.
    ''' </summary>
    Public Enum TIPO_SCADENZA
        TS_MANUT_SCAD
        TS_CALIBR_SCAD
    End Enum

#Region "Data fields"

    Private mNum As Integer
    Private mTempo As Date
    Private mTipoSonda As VariabiliGlobali.TIPO_SONDA
    Private mID As String
    Private mTipoScadenza As TIPO_SCADENZA
    ''' <summary>
    ''' Set when each instance is created, to one year before that moment, so a new record starts
    ''' out as last notified a year ago instead of at Date.MinValue.
    ''' </summary>
    Private mUltimaNotifica As Date = Now.AddYears(-1)

#End Region

#Region "Proprietà"

    Public Property Num() As Integer
        Get
            Return mNum
        End Get
        Set(ByVal Value As Integer)
            mNum = Value
        End Set
    End Property

    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal Value As Date)
            mTempo = Value
        End Set
    End Property

    Public Property TipoSonda() As VariabiliGlobali.TIPO_SONDA
        Get
            Return mTipoSonda
        End Get
        Set(ByVal Value As VariabiliGlobali.TIPO_SONDA)
            mTipoSonda = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property

    Public Property TipoScadenza() As TIPO_SCADENZA
        Get
            Return mTipoScadenza
        End Get
        Set(ByVal Value As TIPO_SCADENZA)
            mTipoScadenza = Value
        End Set
    End Property

    Public Property UltimaNotifica() As Date
        Get
            Return mUltimaNotifica
        End Get
        Set(ByVal Value As Date)
            mUltimaNotifica = Value
        End Set
    End Property

#End Region

#Region "Proprietà IMyCollObj"

    ''' <summary>
    ''' Read-only mirror of Num, so assigning Num also changes the key under which the object is
    ''' found in a keyed collection.
    ''' </summary>
    Public ReadOnly Property Key() As Integer Implements ClassiBase.IMyCollObj(Of Integer).Key
        Get
            Return mNum
        End Get
    End Property

#End Region

#Region "Metodi"

    ''' <summary>
    ''' Private, so callers normally see the typed Clone; calls made through ICloneable arrive here
    ''' and return the same shallow copy as an Object.
    ''' </summary>
    Private Function myClone() As Object Implements System.ICloneable.Clone
        Return Me.Clone
    End Function

    ''' <summary>
    ''' MemberwiseClone copies each field; all of them are value types or immutable strings, so
    ''' editing the copy, UltimaNotifica included, never alters the original.
    ''' </summary>
    Public Function Clone() As cScadenza
        Clone = CType(MemberwiseClone(), cScadenza)
    End Function

#End Region

End Class

Public Class cStato
    Implements ClassiBase.IMyCollObj(Of Integer)
    Implements ICloneable

    ''' <summary>
    ''' Selects which Boolean flag of the probe an entry refers to; Valore holds that flag's value,
    ''' and reordering the members changes their underlying integers 0 to 2.
    ''' </summary>
    Public Enum TIPO_CAMPO
        TC_MANUTENZIONE
        TC_CALIBRAZIONE
        TC_ABILITATO
    End Enum


#Region "Data Fields"

    Private mNum As Integer
    Private mTempo As Date
    Private mTipoSonda As VariabiliGlobali.TIPO_SONDA
    Private mID As String
    Private mCampo As TIPO_CAMPO
    Private mValore As Boolean
    Private mUtente As String

#End Region

#Region "Proprietà"

    Public Property Num() As Integer
        Get
            Return mNum
        End Get
        Set(ByVal Value As Integer)
            mNum = Value
        End Set
    End Property

    Public Property Tempo() As Date
        Get
            Return mTempo
        End Get
        Set(ByVal Value As Date)
            mTempo = Value
        End Set
    End Property

    Public Property TipoSonda() As VariabiliGlobali.TIPO_SONDA
        Get
            Return mTipoSonda
        End Get
        Set(ByVal Value As VariabiliGlobali.TIPO_SONDA)
            mTipoSonda = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property

    Public Property Campo() As TIPO_CAMPO
        Get
            Return mCampo
        End Get
        Set(ByVal Value As TIPO_CAMPO)
            mCampo = Value
        End Set
    End Property

    Public Property Valore() As Boolean
        Get
            Return mValore
        End Get
        Set(ByVal Value As Boolean)
            mValore = Value
        End Set
    End Property

    Public Property Utente() As String
        Get
            Return mUtente
        End Get
        Set(ByVal Value As String)
            mUtente = Value
        End Set
    End Property

#End Region

#Region "Proprietà IMyCollObj"

    Public ReadOnly Property Key() As Integer Implements ClassiBase.IMyCollObj(Of Integer).Key
        Get
            Return mNum
        End Get
    End Property

#End Region

#Region "Metodi"

    ''' <summary>
    ''' Shallow copy by MemberwiseClone; with only value types and strings as fields, the copy
    ''' shares nothing mutable with the original.
    ''' </summary>
    Public Function Clone() As cStato
        Return CType(MemberwiseClone(), cStato)
    End Function

    ''' <summary>
    ''' ICloneable entry point, kept private behind the typed Clone above.
    ''' </summary>
    Private Function CloneObject() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function

#End Region

End Class


''' <summary>
''' Unlike cStato it has no Num, Key or cloning, and Tempo, TipoSonda, Campo and Valore are plain
''' text, so any formatting of the date, enum names and Boolean must be done before assignment.
''' </summary>
Public Class cStatoStampa

#Region "Data Fields"

    Private mTempo As String
    Private mTipoSonda As String
    Private mID As String
    Private mCampo As String
    Private mValore As String
    Private mUtente As String

#End Region

#Region "Proprietà"

    Public Property Tempo() As String
        Get
            Return mTempo
        End Get
        Set(ByVal Value As String)
            mTempo = Value
        End Set
    End Property

    Public Property TipoSonda() As String
        Get
            Return mTipoSonda
        End Get
        Set(ByVal Value As String)
            mTipoSonda = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property

    Public Property Campo() As String
        Get
            Return mCampo
        End Get
        Set(ByVal Value As String)
            mCampo = Value
        End Set
    End Property

    Public Property Valore() As String
        Get
            Return mValore
        End Get
        Set(ByVal Value As String)
            mValore = Value
        End Set
    End Property

    Public Property Utente() As String
        Get
            Return mUtente
        End Get
        Set(ByVal Value As String)
            mUtente = Value
        End Set
    End Property

#End Region

End Class
