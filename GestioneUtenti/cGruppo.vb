' Holds one user group: a numeric ID, a name and an active flag that starts True. It is keyed in
' collections by its name rather than by its ID.
Imports ClassiBase

Public Class cGruppo : Implements IMyCollObj(Of String)
    Private mID As Short
    Public Property ID() As Short
        Get
            Return mID
        End Get
        Set(ByVal value As Short)
            mID = value
        End Set
    End Property

    Private mNome As String
    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property

    Private mAttivo As Boolean = True
    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal value As Boolean)
            mAttivo = value
        End Set
    End Property

    Public ReadOnly Property Key() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Return mNome
        End Get
    End Property

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, which duplicates every field here because each is a
    ''' value type or an immutable string.
    ''' </summary>
    Public Function Clone() As cGruppo
        Return CType(MemberwiseClone(), cGruppo)
    End Function
End Class
