' Holds one mail recipient: ID, address, display name, active flag and a weekly cOrario schedule.
' Its Key is the address, so the owning collection is keyed by address. It is marked serializable
' and copied through CloneObject.
Imports ClassiBase
Imports GestioneOrario

<Serializable()> _
Public Class cSingleMail
    Inherits cMyCollObjGroup(Of String)

    Private mID As Short
    Private mIndirizzo As String
    Private mNome As String
    ''' <summary>
    ''' New recipients start active, so they receive mail until turned off.
    ''' </summary>
    Private mAttivo As Boolean = True
    ''' <summary>
    ''' Each recipient gets its own schedule object, which RiempiCampi fills day by day.
    ''' </summary>
    Private mOrario As New cOrario()

    Public Property ID() As Short
        Get
            Return mID
        End Get
        Set(ByVal Value As Short)
            mID = Value
        End Set
    End Property

    Public Property Indirizzo() As String
        Get
            Return mIndirizzo
        End Get
        Set(ByVal Value As String)
            mIndirizzo = Value
        End Set
    End Property


    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal Value As String)
            mNome = Value
        End Set
    End Property

    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal Value As Boolean)
            mAttivo = Value
        End Set
    End Property

    Public Property Orario() As cOrario
        Get
            Return mOrario
        End Get
        Set(ByVal Value As cOrario)
            mOrario = Value
        End Set
    End Property


    ''' <summary>
    ''' Follows Indirizzo, so changing the address changes the key the collection uses.
    ''' </summary>
    Public Overrides ReadOnly Property Key() As String
        Get
            Return mIndirizzo
        End Get
    End Property

    ''' <summary>
    ''' Satisfies the base class clone contract by returning the typed Clone result.
    ''' </summary>
    Public Overrides Function CloneMe() As Object
        Return Clone()
    End Function

    Public Function Clone() As cSingleMail
        Clone = CloneObject(Me)
    End Function


End Class
