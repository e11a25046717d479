' Holds serializable per-variable settings. In a default VarConfig, DataloggerSupported is False.
Namespace Nodes
    Namespace Vars


#Region "Configuration"
        <Serializable()>
        Public Structure VarConfig

            Dim DataloggerSupported As Boolean

        End Structure

#End Region

    End Namespace
End Namespace
