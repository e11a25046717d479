''' <summary>
''' Stores items in a SortedList keyed by each item's Key and exposes that live list, so callers
''' add, replace and remove entries on it directly.
''' </summary>
<Serializable()> _
Public Class cMyTableColl(Of T1 As IMyCollObj(Of T2), T2 As IComparable)
    Implements IMyTableColl(Of T1, T2)


    Protected mConnStr As String

    Protected mTipi As New SortedList 'T1 As IMyCollObj


    Public Property ConnectionString() As String Implements IMyTableColl(Of T1, T2).ConnectionString
        Get
            ConnectionString = mConnStr
        End Get
        Set(ByVal Value As String)
            mConnStr = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 after adding the item. When the key is already present it returns -1 and leaves
    ''' the existing entry in place.
    ''' </summary>
    Public Function Inserisci(ByVal p1 As T1) As Integer Implements IMyTableColl(Of T1, T2).Inserisci
        Inserisci = 0
        If mTipi.Contains(p1.Key) Then
            Inserisci = -1
        Else
            mTipi.Add(p1.Key, p1)
        End If
    End Function

    Public ReadOnly Property Tipi() As SortedList Implements IMyTableColl(Of T1, T2).Tipi
        Get
            Tipi = mTipi
        End Get
    End Property
End Class
