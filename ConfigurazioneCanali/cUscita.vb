Imports System.Data.SqlClient

''' <summary>
''' One output (relay or set point) of ConfUscite. A failed command is retried for
''' TempoTentativi seconds, then reported by mail / sms when MailFall / SmsFall are set.
''' </summary>
<Serializable()> _
Public Class cUscita
    Inherits cSonda

    ''' <summary>
    ''' Failures are not reported by mail or sms until these flags are set, since both default to
    ''' False.
    ''' </summary>
    Private mMailFall As Boolean
    Private mSmsFall As Boolean
    ''' <summary>
    ''' New outputs retry for 60 seconds by default.
    ''' </summary>
    Private mTempoTentativi As Integer = 60

    ''' <summary>
    ''' A new output is digital, and LeggiSonda overwrites this when the row is loaded.
    ''' </summary>
    Public Sub New()
        TipoIngresso = cIngresso.TIPO_INGRESSO.DIGITALE
    End Sub

    Public Property MailFall() As Boolean
        Get
            Return mMailFall
        End Get
        Set(ByVal value As Boolean)
            mMailFall = value
        End Set
    End Property
    Public Property SmsFall() As Boolean
        Get
            Return mSmsFall
        End Get
        Set(ByVal value As Boolean)
            mSmsFall = value
        End Set
    End Property
    Public Property TempoTentativi() As Integer
        Get
            Return mTempoTentativi
        End Get
        Set(ByVal value As Integer)
            mTempoTentativi = value
        End Set
    End Property

    ''' <summary>
    ''' CloneMe returns the whole output, cSonda fields included, through CloneObject.
    ''' </summary>
    Public Overrides Function CloneMe() As Object
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

End Class

''' <summary>
''' The outputs of ConfUscite, with their groups in UsciteGruppi. With BloccoDispositivi, outputs
''' of other devices than UnicoDispositivo are disabled on loading.
''' </summary>
<Serializable()> _
Public Class cConfUscite
    Inherits ClassiBase.cMyTableCollGroup(Of cUscita, String)

    ''' <summary>
    ''' mBloccoIndirizzi is kept only for the property below, and nothing in this class reads it.
    ''' </summary>
    Private mBloccoDispositivi As Boolean
    Private mBloccoIndirizzi As Boolean
    Private mUnicoDispositivo As String = ""

    Public Sub New()
        SelectQuery = "SELECT * FROM ConfUscite ORDER BY CU_ID"
        DeleteQuery = "DELETE FROM ConfUscite"
        StoredProcedure = "INSERT_CONFUSCITE"
    End Sub

    Public Property BloccoDispositivi() As Boolean
        Get
            Return mBloccoDispositivi
        End Get
        Set(ByVal value As Boolean)
            mBloccoDispositivi = value
        End Set
    End Property
    Public Property BloccoIndirizzi() As Boolean
        Get
            Return mBloccoIndirizzi
        End Get
        Set(ByVal value As Boolean)
            mBloccoIndirizzi = value
        End Set
    End Property
    Public Property UnicoDispositivo() As String
        Get
            Return mUnicoDispositivo
        End Get
        Set(ByVal value As String)
            mUnicoDispositivo = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike cListaDispositivi, outputs of other devices stay in the list but are disabled. For
    ''' example, with UnicoDispositivo "DM_VR18", an output on another model loads with Abilitato
    ''' False. Only a property changes and nothing is removed, so enumerating mTipi.Values directly
    ''' is enough.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        If Not MyBase.CaricaDati() Then Return False
        If mBloccoDispositivi Then
            For Each p As cUscita In mTipi.Values
                If p.Dispositivo <> mUnicoDispositivo Then p.Abilitato = False
            Next
        End If
        Return True
    End Function

    Protected Overrides Sub RiempiCampi(ByVal p As cUscita, ByVal r As DataRow)
        ' The shared CU_ columns are read first, then the three columns only outputs have.
        p.LeggiSonda(r, "CU_")
        p.MailFall = CBool(r("CU_MailFall"))
        p.SmsFall = CBool(r("CU_SmsFall"))
        p.TempoTentativi = CInt(r("CU_TempoTentativi"))
    End Sub

    Protected Overrides Sub CompilaParametri(ByVal p As cUscita, ByVal c As SqlCommand)
        ' The shared parameters are added first, then the output-only ones, all of which
        ' INSERT_CONFUSCITE must accept.
        p.ScriviSonda(c)
        c.Parameters.Add("@MailFall", SqlDbType.Bit).Value = p.MailFall
        c.Parameters.Add("@SmsFall", SqlDbType.Bit).Value = p.SmsFall
        c.Parameters.Add("@TempoTentativi", SqlDbType.Int).Value = p.TempoTentativi
    End Sub

    Protected Overrides Sub CaricaGruppi(ByVal cnn As SqlConnection)
        ' The cConfCanali helper is reused with this table's query, where UG_Uscita holds the
        ' output ID.
        cConfCanali.CaricaGruppiSonde(mTipi, cnn, "SELECT UG_Uscita, UG_Gruppo FROM UsciteGruppi")
    End Sub

    Protected Overrides Sub SalvaGruppi(ByVal p As cUscita, ByVal t As SqlTransaction, ByVal cnn As SqlConnection)
        ' The helper gets a DELETE for the output's rows and an INSERT per group, both using @ID,
        ' run on connection cnn inside transaction t.
        cConfCanali.SalvaGruppiSonda(p, t, cnn, "DELETE FROM UsciteGruppi WHERE UG_Uscita = @ID", "INSERT INTO UsciteGruppi (UG_Uscita, UG_Gruppo) VALUES (@ID, @Gruppo)")
    End Sub

End Class
