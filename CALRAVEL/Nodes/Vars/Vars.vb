' Keeps variables in a VB Collection keyed by their full address, guarded by a lock that admits
' many readers or one writer. Both Add overloads refuse duplicates: the factory returns the Var
' already stored for that address, and the other keeps the first one silently. Lookup by full
' address uses the key. Lookup by ID or enum ID scans every entry and throws a CALRAVELException
' with ERR_INVALID_FIELD_VAL when nothing matches.
Imports Peldedor.Calcara.Threading.ResourceLocks
Imports CALRAVEL.Exceptions


Namespace Nodes.Vars

    Public Class Vars
        Implements System.Collections.IEnumerable

        Private m_CollVars As New Collection
        Dim _oLock As New OneManyResourceLock

        ''' <summary>
        ''' Runs under the write lock. The Collection throws if no var has this address.
        ''' </summary>
        Public Sub Remove(ByVal TheVarAddress As VarAddress)
            Using _oLock.WaitToWrite
                Call m_CollVars.Remove(TheVarAddress.FullAddress)
            End Using
        End Sub

        ''' <summary>
        ''' The check and the insert happen under one write lock, so two callers asking for the same
        ''' address receive the same Var instance. The key is computed before the lock is taken.
        ''' </summary>
        Public Function Add(ByVal TheParent As Devices.Device, ByVal TheVarAddress As VarAddress) As Var
            Dim k As String = TheVarAddress.FullAddress

            Using _oLock.WaitToWrite
                If m_CollVars.Contains(k) Then
                    Return m_CollVars.Item(k)
                Else
                    Dim V As Var = New Var(TheParent, TheVarAddress)
                    m_CollVars.Add(V, k)
                    Return V
                End If
            End Using
        End Function

        ''' <summary>
        ''' Unlike the factory overload, a Var whose address is already present is dropped without
        ''' notice, and the caller's instance is not stored.
        ''' </summary>
        Public Sub Add(ByVal TheVar As Var)
            Using _oLock.WaitToWrite
                Dim k As String = TheVar.Address.FullAddress

                If Not m_CollVars.Contains(k) Then
                    Call m_CollVars.Add(TheVar, k)
                End If
            End Using
        End Sub

        Public Function Contains(ByVal TheFullAddress As String) As Boolean
            Using _oLock.WaitToRead
                Return m_CollVars.Contains(TheFullAddress)
            End Using
        End Function

        ''' <summary>
        ''' With an unknown key the Collection itself throws, not a CALRAVELException as ItemFromID
        ''' does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal TheFullAddress As String) As Var
            Get
                Using _oLock.WaitToRead
                    Return m_CollVars.Item(TheFullAddress)
                End Using
            End Get

        End Property

        ''' <summary>
        ''' This is a linear scan in insertion order. The first Var whose Address.ID equals TheID
        ''' wins, so with duplicate IDs the earliest one added is returned.
        ''' </summary>
        Public ReadOnly Property ItemFromID(ByVal TheID As String) As Var
            Get
                Using _oLock.WaitToRead
                    For Each V As Var In m_CollVars
                        If V.Address.ID = TheID Then
                            Return V
                        End If
                    Next
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, {"La variabile con Enum " & TheID.ToString & " non esiste"})
                End Using
            End Get

        End Property

        ''' <summary>
        ''' Uses the same scan as the string overload but compares Address.EnumID instead.
        ''' </summary>
        Public ReadOnly Property ItemFromID(ByVal TheID As Short) As Var
            Get
                Using _oLock.WaitToRead
                    For Each V As Var In m_CollVars
                        If V.Address.EnumID = TheID Then
                            Return V
                        End If
                    Next
                    Throw New CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, {"La variabile con Enum " & TheID.ToString & " non esiste"})
                End Using
            End Get

        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Using _oLock.WaitToRead
                Return m_CollVars.GetEnumerator
            End Using
        End Function
    End Class


End Namespace
