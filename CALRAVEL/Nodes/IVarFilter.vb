Namespace Nodes

    Namespace Vars

#Region "Classi"
        ''' <summary>
        ''' Implementers report one read-only filter kind, and the interface offers no way to set
        ''' it.
        ''' </summary>
        Public Interface IVarFilter

            ''' <summary>
            ''' FILTER_NONE is 0, the default.
            ''' </summary>
            Enum FILTER_TYPE As Short
                FILTER_NONE
                ''' <summary>
                ''' Implicitly valued 1, since unassigned Enum members count up from FILTER_NONE.
                ''' </summary>
                FILTER_IGNORE_VALUE
            End Enum

            ReadOnly Property FilterType As FILTER_TYPE

        End Interface
#End Region

    End Namespace

End Namespace
