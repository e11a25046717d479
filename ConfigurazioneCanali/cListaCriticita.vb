Imports System.Data.SqlClient

''' <summary>
''' A criticality level of table Criticita: who may acknowledge, whether a note is required,
''' which extra notices are sent and how often an alarm is notified again.
''' </summary>
<Serializable()> _
Public Class Criticita
    Implements ClassiBase.IMyCollObj(Of Short)

    ''' <summary>
    ''' Each INVIOAGGIUNTIVO value is saved as a TinyInt through CByte in CompilaParametri and read
    ''' back with CInt in RiempiCampi. The number is what the table holds, so renumbering a member
    ''' changes the meaning of rows already saved.
    ''' </summary>
    Public Enum INVIOAGGIUNTIVO
        NESSUNO = 0
        EXTRA = 1
        EXTRA_AUDIO = 2
        TUTTI = 3
    End Enum
    ''' <summary>
    ''' ACCETTADA is saved and read as a number in the same way as INVIOAGGIUNTIVO, so its values
    ''' must stay as they are.
    ''' </summary>
    Public Enum ACCETTADA
        QUALSIASI = 0
        SUPERVISOR = 1
        TUTTI = 2
    End Enum
    ''' <summary>
    ''' RIPETIINVIO is also stored as a TinyInt. NONRIPETERE is 0, which is the value an unset
    ''' mTipoRipeti holds.
    ''' </summary>
    Public Enum RIPETIINVIO
        NONRIPETERE = 0
        SEMPRE = 1
        ALLARMESENZATACITA = 2
        TACITATIINALLARME = 3
        ALLARMATIINALLARME = 4
    End Enum

    ''' <summary>
    ''' mID starts at 0, and so does every enum field, which then reads NESSUNO, QUALSIASI and
    ''' NONRIPETERE. The level that CaricaDati creates never sets these fields, so it gets ID 0 with
    ''' no extra notices, acceptance by anyone, no repeats, MinRipeti 0 and no note required.
    ''' </summary>
    Private mID As Short
    Private mNome As String = ""
    Private mRichiediNotaAcc As Boolean
    Private mInvio As INVIOAGGIUNTIVO
    Private mAccetta As ACCETTADA
    Private mTipoRipeti As RIPETIINVIO
    Private mMinRipeti As Integer

    Public Property ID() As Short
        Get
            Return mID
        End Get
        Set(ByVal value As Short)
            mID = value
        End Set
    End Property
    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property
    Public Property RichiediNotaAcc() As Boolean
        Get
            Return mRichiediNotaAcc
        End Get
        Set(ByVal value As Boolean)
            mRichiediNotaAcc = value
        End Set
    End Property
    Public Property Invio() As INVIOAGGIUNTIVO
        Get
            Return mInvio
        End Get
        Set(ByVal value As INVIOAGGIUNTIVO)
            mInvio = value
        End Set
    End Property
    Public Property Accetta() As ACCETTADA
        Get
            Return mAccetta
        End Get
        Set(ByVal value As ACCETTADA)
            mAccetta = value
        End Set
    End Property
    Public Property TipoRipeti() As RIPETIINVIO
        Get
            Return mTipoRipeti
        End Get
        Set(ByVal value As RIPETIINVIO)
            mTipoRipeti = value
        End Set
    End Property
    ''' <summary>
    ''' Minutes between two repeated notices.
    ''' </summary>
    Public Property MinRipeti() As Integer
        Get
            Return mMinRipeti
        End Get
        Set(ByVal value As Integer)
            mMinRipeti = value
        End Set
    End Property

    ''' <summary>
    ''' The key is the ID, which is the value the level-0 check in CaricaDati and GetByID look up in
    ''' mTipi.
    ''' </summary>
    Public ReadOnly Property Key() As Short Implements ClassiBase.IMyCollObj(Of Short).Key
        Get
            Return mID
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

End Class

''' <summary>
''' The criticality levels, keyed by ID. Level 0 always exists (added on loading when the table
''' lacks it) so an input slot left at 0 finds a level with no extra rules.
''' </summary>
<Serializable()> _
Public Class cListaCriticita
    Inherits ClassiBase.cMyTableCollPlus(Of Criticita, Short)

    ''' <summary>
    ''' mNessuna is Shared, so UpdateLanguage renames it for every list. Only levels created after
    ''' the call get the new name, and rows read from the table keep their own CR_Nome.
    ''' </summary>
    Private Shared mNessuna As String = "Nessuna"

    Public Sub New()
        ' Ordering by CR_ID loads the levels in ascending ID order.
        SelectQuery = "SELECT * FROM Criticita ORDER BY CR_ID"
        DeleteQuery = "DELETE FROM Criticita"
        StoredProcedure = "INSERT_CRITICITA"
    End Sub

    ''' <summary>
    ''' When the base load fails, this returns False straight away and no level 0 is added.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        If Not MyBase.CaricaDati() Then Return False
        ' CShort(0) makes the lookup use the collection's Short key type.
        If Not mTipi.Contains(CShort(0)) Then
            Dim c As New Criticita
            c.Nome = mNessuna
            Inserisci(c)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Nothing when the level does not exist.
    ''' </summary>
    Public Function GetByID(ByVal iID As Short) As Criticita
        ' Checking Contains first turns a missing ID into Nothing instead of leaving the indexer
        ' to handle an absent key.
        If mTipi.Contains(iID) Then Return mTipi(iID)
        Return Nothing
    End Function

    Public Shared Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage)
        ' The current name is passed as the fallback of CercaVoce. When the section is absent,
        ' nothing changes.
        If Lang.SetSection("cListaCriticita") Then mNessuna = Lang.CercaVoce("Nessuna", mNessuna)
    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As Criticita, ByVal r As DataRow)
        ' CShort fails on a NULL or a value outside the Short range, so CR_ID must be a small
        ' integer.
        p.ID = CShort(r("CR_ID"))
        p.Nome = r("CR_Nome").ToString.Trim
        p.RichiediNotaAcc = CBool(r("CR_RichiediNotaAcc"))
        ' These integers go into the enums without a range check, so a stored 7 stays 7 and
        ' matches no named member.
        p.Invio = CInt(r("CR_Invio"))
        p.Accetta = CInt(r("CR_Accetta"))
        p.TipoRipeti = CInt(r("CR_TipoRipeti"))
        p.MinRipeti = CInt(r("CR_MinRipeti"))
    End Sub

    Protected Overrides Sub CompilaParametri(ByVal p As Criticita, ByVal c As SqlCommand)
        With c.Parameters
            ' The parameter names must match those of INSERT_CRITICITA. CByte on the enums
            ' overflows for a value outside 0–255.
            .Add("@ID", SqlDbType.SmallInt).Value = p.ID
            .Add("@Nome", SqlDbType.VarChar, 50).Value = p.Nome
            .Add("@RichiediNotaAcc", SqlDbType.Bit).Value = p.RichiediNotaAcc
            .Add("@Invio", SqlDbType.TinyInt).Value = CByte(p.Invio)
            .Add("@Accetta", SqlDbType.TinyInt).Value = CByte(p.Accetta)
            .Add("@TipoRipeti", SqlDbType.TinyInt).Value = CByte(p.TipoRipeti)
            .Add("@MinRipeti", SqlDbType.Int).Value = p.MinRipeti
        End With
    End Sub

End Class
