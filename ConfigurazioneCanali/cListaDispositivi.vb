Imports System.Data.SqlClient

''' <summary>
''' A configured field device of table Dispositivi: its model (driver code, as DM_VR18), the
''' port it hangs on (serial port name or IP:port) and its node address.
''' </summary>
<Serializable()> _
Public Class cDispositivo
    Implements ClassiBase.IMyCollObj(Of String)

    ''' <summary>
    ''' Nome is the key of the device in cListaDispositivi.
    ''' </summary>
    Private mNome As String = ""
    Private mModello As String = ""
    Private mPorta As String = ""
    Private mIndirizzo As String = ""

    Public Property Nome() As String
        Get
            Return mNome
        End Get
        Set(ByVal value As String)
            mNome = value
        End Set
    End Property
    Public Property Modello() As String
        Get
            Return mModello
        End Get
        Set(ByVal value As String)
            mModello = value
        End Set
    End Property
    Public Property Porta() As String
        Get
            Return mPorta
        End Get
        Set(ByVal value As String)
            mPorta = value
        End Set
    End Property
    Public Property Indirizzo() As String
        Get
            Return mIndirizzo
        End Get
        Set(ByVal value As String)
            mIndirizzo = value
        End Set
    End Property

    ''' <summary>
    ''' The key is the name, so names, not models, tell devices apart in mTipi.
    ''' </summary>
    Public ReadOnly Property Key() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Return mNome
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

End Class

''' <summary>
''' The configured devices, keyed by name. With the licence's BloccoDispositivi only devices of
''' model UnicoDispositivo are loaded.
''' </summary>
<Serializable()> _
Public Class cListaDispositivi
    Inherits ClassiBase.cMyTableCollPlus(Of cDispositivo, String)

    ''' <summary>
    ''' The default is False, so nothing is filtered unless the caller sets this before CaricaDati
    ''' runs.
    ''' </summary>
    Private mBloccoDispositivi As Boolean
    Private mUnicoDispositivo As String = ""

    Public Sub New()
        ' Ordering by DI_Nome loads the devices in name order.
        SelectQuery = "SELECT * FROM Dispositivi ORDER BY DI_Nome"
        DeleteQuery = "DELETE FROM Dispositivi"
        StoredProcedure = "INSERT_DISPOSITIVI"
    End Sub

    Public Property BloccoDispositivi() As Boolean
        Get
            Return mBloccoDispositivi
        End Get
        Set(ByVal value As Boolean)
            mBloccoDispositivi = value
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
    ''' The filter runs only after a successful base load, so BloccoDispositivi and UnicoDispositivo
    ''' must be set before this is called. For example, with UnicoDispositivo "DM_VR18" and devices
    ''' A (DM_VR18) and B (another model), only A remains.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        If Not MyBase.CaricaDati() Then Return False
        If mBloccoDispositivi Then
            ' The values are copied into a new ArrayList because removing from mTipi while
            ' enumerating its own Values would break the enumeration.
            For Each d As cDispositivo In New ArrayList(mTipi.Values)
                If d.Modello <> mUnicoDispositivo Then mTipi.Remove(d.Key)
            Next
        End If
        Return True
    End Function

    Protected Overrides Sub RiempiCampi(ByVal p As cDispositivo, ByVal r As DataRow)
        ' The values are trimmed on reading, so the comparison of Modello with UnicoDispositivo
        ' and the key lookups see no padding.
        p.Nome = r("DI_Nome").ToString.Trim
        p.Modello = r("DI_Modello").ToString.Trim
        p.Porta = r("DI_Porta").ToString.Trim
        p.Indirizzo = r("DI_Indirizzo").ToString.Trim
    End Sub

    Protected Overrides Sub CompilaParametri(ByVal p As cDispositivo, ByVal c As SqlCommand)
        ' The four parameters mirror the DI_ columns and must match the names INSERT_DISPOSITIVI
        ' takes.
        c.Parameters.Add("@Nome", SqlDbType.VarChar, 50).Value = p.Nome
        c.Parameters.Add("@Modello", SqlDbType.VarChar, 50).Value = p.Modello
        c.Parameters.Add("@Porta", SqlDbType.VarChar, 50).Value = p.Porta
        c.Parameters.Add("@Indirizzo", SqlDbType.VarChar, 50).Value = p.Indirizzo
    End Sub

End Class
