''' <summary>
''' A keyed collection with a connection string, items in the Tipi list, and insertion.
''' </summary>
Public Interface IMyTableColl(Of T1 As IMyCollObj(Of T2), T2 As IComparable)
  Property ConnectionString() As String
  ReadOnly Property Tipi() As SortedList
  Function Inserisci(ByVal p1 As T1) As Integer
End Interface
