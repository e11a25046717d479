' Builds the text keys that name nodes and variables, and raises the idle settings of a network
' configuration to their minimums. Keys join names and addresses with FULL_ADDRESS_SEP, and each
' friendly variant puts an underscore in the same places. One shared instance is created when the
' type initializes, and the type initializer hooks a do-nothing process-exit handler.
Imports CALRAVEL.Nodes.Drivers

Namespace Globals
Public Class Lang
    Public Shared Sub NetConfigNormalize(ByRef TheNetConfig As CALRAVEL.Nodes.Drivers.NetConfig)
        ' Values below the minimum are raised to it and larger ones are kept, e.g. IdleSecs 0
        ' becomes 1 while 5 stays 5.
        If TheNetConfig.Idle.IdleAfterErrorSecs < DEF_IDLE_AFTER_ERROR_SECS Then
            TheNetConfig.Idle.IdleAfterErrorSecs = DEF_IDLE_AFTER_ERROR_SECS
        End If
        If TheNetConfig.Idle.IdleSecs < DEF_IDLE_SECS Then
            TheNetConfig.Idle.IdleSecs = DEF_IDLE_SECS
        End If
    End Sub

    Private Shared Function FullAddressNormalize(ByVal fullAddress As String) As String
        ' Every dot becomes an underscore, e.g. "1.2.3" gives "1_2_3".
        FullAddressNormalize = fullAddress.Replace(".", "_")
    End Function

    Public Shared ReadOnly AppName As String
    Public Const FULL_ADDRESS_SEP As String = "à"
    Public Const FULL_ADDRESS_FRIENDLY_SEP As String = "_"
    Public Const DEF_IDLE_SECS As Long = 1
    Public Const DEF_IDLE_AFTER_ERROR_SECS As Long = 1
    Public Const DEF_MIN_POLLING_SECS As Long = 1

    Public Shared Function VarGetFullAddress(ByVal DriverName As String, ByVal ThePortType As CALRAVEL.Nodes.Drivers.PORT_TYPE, ByVal ThePortAddress As String, ByVal TheDeviceModel As String, ByVal TheDeviceAddress As String, ByVal TheVarID As String) As String
        ' The port type follows the driver name with no separator, and & turns the enum into its
        ' number, e.g. "D", port type 2, "COM1", "M", "5", "V" give "D2àCOM1àMà5àV".
        VarGetFullAddress = DriverName & ThePortType & FULL_ADDRESS_SEP & ThePortAddress & FULL_ADDRESS_SEP & TheDeviceModel & FULL_ADDRESS_SEP & TheDeviceAddress & FULL_ADDRESS_SEP & TheVarID
    End Function
    Public Shared Function VarGetFullFriendlyAddress(ByVal DriverName As String, ByVal ThePortType As CALRAVEL.Nodes.Drivers.PORT_TYPE, ByVal ThePortAddress As String, ByVal TheDeviceModel As String, ByVal TheDeviceAddress As String, ByVal TheVarID As String) As String
        VarGetFullFriendlyAddress = DriverName & ThePortType & FULL_ADDRESS_FRIENDLY_SEP & ThePortAddress & FULL_ADDRESS_FRIENDLY_SEP & TheDeviceModel & FULL_ADDRESS_FRIENDLY_SEP & TheDeviceAddress & FULL_ADDRESS_FRIENDLY_SEP & TheVarID
    End Function
    Public Shared ReadOnly Property NodeGetAddress(ByVal TheNetConfig As NetConfig) As String
        Get
            ' Here the separator does sit between assembly file name and port type, e.g.
            ' "drv.dll", 2, "COM1" give "drv.dllà2àCOM1".
            NodeGetAddress = TheNetConfig.Assembly.FileName & FULL_ADDRESS_SEP & TheNetConfig.Port.Type & FULL_ADDRESS_SEP & TheNetConfig.Port.Address
        End Get
    End Property
    Public Shared ReadOnly Property NodeGetFriendlyAddress(ByVal TheNetConfig As NetConfig) As String
        Get
            NodeGetFriendlyAddress = TheNetConfig.Assembly.FileName & FULL_ADDRESS_FRIENDLY_SEP & TheNetConfig.Port.Type & FULL_ADDRESS_FRIENDLY_SEP & TheNetConfig.Port.Address
        End Get
    End Property

#Region " Lib init/terminate "

    Private Shared Sub ProcessExit(ByVal sender As Object, ByVal e As System.EventArgs)
        'NO-OP
    End Sub

    'Global static instance
    Private Shared m_Value As New Lang()

    Public Shared ReadOnly Property Value() As Lang
        Get
            Return m_Value
        End Get
    End Property

    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf ProcessExit
    End Sub

#End Region

End Class
End Namespace
