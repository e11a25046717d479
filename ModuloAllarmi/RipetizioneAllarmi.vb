''' <summary>
''' Holds one row of the RipetizioneAllarmi table as a cRipetizione, and cListaRipetizioni loads
''' every row of that table into a keyed collection of them through the base class's CaricaDati,
''' which calls RiempiCampi once per row. RiempiCampi fills only ID, Ingresso (trimmed), Allarme and
''' UltimoInvio, assigning RA_ID, RA_Allarme and RA_UltimoInvio straight from the row without a
''' DBNull check, so Accettato and Finito keep their True defaults after loading. The collection key
''' is the ID as text, so ID 42 is stored under "42". Clone returns a shallow MemberwiseClone copy
''' that shares the same Ingresso string. CompilaParametri is empty, so no fields are put into
''' command parameters here.
''' </summary>
Public Class cRipetizione
    Implements ClassiBase.IMyCollObj(Of String)
    Dim mID As Integer
    Dim mIngresso As String
    Dim mAllarme As Integer
    Dim mUltimoInvio As DateTime
    Dim mAccettato As Boolean = True
    Dim mFinito As Boolean = True
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property
    Public Property Ingresso() As String
        Get
            Return mIngresso
        End Get
        Set(ByVal Value As String)
            mIngresso = Value
        End Set
    End Property
    Public Property Allarme() As Integer
        Get
            Return mAllarme
        End Get
        Set(ByVal Value As Integer)
            mAllarme = Value
        End Set
    End Property

    Public Property UltimoInvio() As Date
        Get
            Return mUltimoInvio
        End Get
        Set(ByVal Value As Date)
            mUltimoInvio = Value
        End Set
    End Property

    Public Property Accettato() As Boolean
        Get
            Return mAccettato
        End Get
        Set(ByVal Value As Boolean)
            mAccettato = Value
        End Set
    End Property

    Public Property Finito() As Boolean
        Get
            Return mFinito
        End Get
        Set(ByVal Value As Boolean)
            mFinito = Value
        End Set
    End Property

    Public ReadOnly Property Key() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Key = mID.ToString
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Me.MemberwiseClone
    End Function
End Class

Public Class cListaRipetizioni
    Inherits ClassiBase.cMyTableCollPlus(Of cRipetizione, String)


    Protected Overrides Sub CompilaParametri(ByVal p As cRipetizione, ByVal Comm As System.Data.SqlClient.SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As cRipetizione, ByVal myRow As System.Data.DataRow)
        With p
            .ID = myRow("RA_ID")
            .Ingresso = myRow("RA_Ingresso").ToString.Trim
            .Allarme = myRow("RA_Allarme")
            .UltimoInvio = myRow("RA_UltimoInvio")
        End With
    End Sub

    Public Overrides Function CaricaDati() As Boolean
        SelectQuery = "select * from RipetizioneAllarmi"
        Return MyBase.CaricaDati
    End Function
End Class
