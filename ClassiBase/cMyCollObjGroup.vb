''' <summary>
''' Base for collection items that belong to groups. It keeps the group codes as string keys of a
''' SortedList and tests membership against a filter list. Subclasses supply the key and the
''' cloning.
''' </summary>
<Serializable()> _
Public MustInherit Class cMyCollObjGroup(Of T As IComparable)
    Implements IMyCollObjGroup(Of T)
    Protected mGruppi As New SortedList

    ''' <summary>
    ''' Rules in order: holding group "1" always matches; otherwise a filter of only "1" fails; then
    ''' holding "2", or a filter containing "2", matches; otherwise any shared code matches.
    ''' Example: groups {"5"} match filter {"3","5"} but not {"3"}.
    ''' </summary>
    Public Overridable Function Appartiene(ByVal iGruppi As SortedList) As Boolean Implements IMyCollObjGroup(Of T).Appartiene
        Dim i As String
        Appartiene = True
        If Not mGruppi.Contains("1") Then
            If iGruppi.Count = 1 And iGruppi.Contains("1") Then
                Appartiene = False
            ElseIf Not mGruppi.Contains("2") Then
                If iGruppi.Contains("2") Then
                    Appartiene = True
                Else
                    Appartiene = False
                    For Each i In iGruppi.Keys
                        If mGruppi.Contains(i) Then
                            Appartiene = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    Public Overridable Property Gruppi() As SortedList Implements IMyCollObjGroup(Of T).Gruppi
        Get
            Gruppi = mGruppi
        End Get
        Set(ByVal Value As SortedList)
            mGruppi = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new list with the same entries, so changing the copy's membership leaves this
    ''' object's list intact.
    ''' </summary>
    Public Overridable Function CloneGruppi() As SortedList
        CloneGruppi = New SortedList(mGruppi)
    End Function

    Public MustOverride ReadOnly Property Key() As T Implements IMyCollObj(Of T).Key

    ' Subclasses keep a typed Clone of their own; this one serves ICloneable.
    Public MustOverride Function CloneMe() As Object Implements ICloneable.Clone

End Class
