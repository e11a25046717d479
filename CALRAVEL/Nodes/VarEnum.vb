Namespace Nodes

    Namespace Vars


#Region "Var"


        Public Enum VAR_MON As Short
            VM_NONE
            VM_CHANGED
            VM_INT
        End Enum

        ''' <summary>
        ''' Bit flags that combine with Or. Read and write together give &amp;H3. The value 0
        ''' has no named member.
        ''' </summary>
        Public Enum VAR_VALUE_SUPPORTED_OPE As UInteger
            VVSO_READ = &H1
            VVSO_WRITE = &H2
        End Enum

        ''' <summary>
        ''' VC_INTERVAL is 0. The values follow declaration order.
        ''' </summary>
        Public Enum VAR_CHANGED_REASON As Integer ' Supportati
            VC_INTERVAL        ' La modifica è un evento periodico avvenuto per la verifica dei dati
            VC_MONITOR         ' La modifica è un evento generato dal driver
            VC_VALUE         ' La modifica è un evento generato da una variazione 

        End Enum
#End Region

        Friend Delegate Sub d_VarChanged(ByVal var As Var, ByVal reason As VAR_CHANGED_REASON)

    End Namespace

End Namespace
