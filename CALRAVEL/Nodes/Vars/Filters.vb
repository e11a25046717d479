' Holds var filters in a Visual Basic Collection and hands them out typed as IVarFilter.
Namespace Nodes.Vars
    Public Class VarFilterIgnoreValue
        Implements IVarFilter

        ''' <summary>
        ''' Always reports FILTER_IGNORE_VALUE; this class holds no other state.
        ''' </summary>
        Public ReadOnly Property FilterType() As IVarFilter.FILTER_TYPE Implements IVarFilter.FilterType
            Get
                Return IVarFilter.FILTER_TYPE.FILTER_IGNORE_VALUE
            End Get
        End Property
    End Class

    Public Class VarFilters
        ''' <summary>
        ''' This Collection is 1-based, so Item(1) is the first filter added and index 0 fails.
        ''' </summary>
        Dim m_Filters As New Collection

        Public Sub Add(ByVal filter As IVarFilter)
            m_Filters.Add(filter)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As IVarFilter
            Get
                Return CType(m_Filters.Item(index), IVarFilter)
            End Get
        End Property
        Public Function GetEnumerator() As System.Collections.IEnumerator
            ' The enumerator yields Object, so callers must cast each item to IVarFilter.
            Return m_Filters.GetEnumerator
        End Function
    End Class
End Namespace
