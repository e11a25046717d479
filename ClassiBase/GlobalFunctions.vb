''' <summary>
''' Shared helpers for deep-copying objects, turning object graphs into byte arrays and back, and
''' adding or removing one access rule on a directory or a registry key. The serialization helpers
''' all use BinaryFormatter over an in-memory stream and let its exceptions reach the caller. The
''' four security helpers share one pattern: read the current access list, change one rule, then
''' write the whole list back. They return True on success. On any exception they return False and
''' store the message in the shared gExMessage, which callers read after a False result.
''' </summary>
Public Module GlobalFunctions
#Region "Variables"
    ''' <summary>
    ''' Only the security helpers' Catch blocks write this, and nothing clears it on success, so it
    ''' can still hold an older message after a later call succeeds.
    ''' </summary>
    Public gExMessage As String
#End Region

#Region "Public Function"
    ''' <summary>
    ''' Makes a deep copy by serializing the whole graph and reading it straight back. The Clone
    ''' streaming context lets types with custom serialization logic tell a copy from a saved state.
    ''' Every type in the graph must be serializable, otherwise Serialize throws, and nothing here
    ''' catches it.
    ''' </summary>
    Public Function CloneObject(Of T)(ByVal obj As T) As T
        ' 1000 is only the starting capacity, and the stream grows for larger graphs.
        Using MyMemoryStream As New System.IO.MemoryStream(1000)
            Dim myFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Clone))
            myFormatter.Serialize(MyMemoryStream, obj)
            ' Rewinds to the start. Without it, Deserialize would begin reading at the end of the
            ' data just written and fail.
            MyMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            Return CType(myFormatter.Deserialize(MyMemoryStream), T)
        End Using
    End Function

    ''' <summary>
    ''' This FileSystemAccessRule constructor sets no inheritance or propagation flags, so the rule
    ''' covers the directory itself and not its contents.
    ''' </summary>
    Public Function AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As System.Security.AccessControl.FileSystemRights, ByVal ControlType As System.Security.AccessControl.AccessControlType) As Boolean
        ' True is the default, and only the Catch branch turns the result to False.
        AddDirectorySecurity = True
        Try
            ' -- Create a new DirectoryInfo object
            Dim dInfo As New System.IO.DirectoryInfo(FileName)
            ' -- Get a DirectorySecurity object that represents the 
            ' -- current security settings
            Dim dSecurity As System.Security.AccessControl.DirectorySecurity = dInfo.GetAccessControl()
            ' -- Add the FileSystemAccessRule to the security settings
            dSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(Account, Rights, ControlType))
            ' -- Set the new access settings
            dInfo.SetAccessControl(dSecurity)
        Catch ex As Exception
            ' A missing path, a null argument or lacking the right to change permissions all end
            ' here.
            AddDirectorySecurity = False
            gExMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The Boolean returned by RemoveAccessRule is discarded, so True means the access list was
    ''' written back, not that a matching rule was found and removed.
    ''' </summary>
    Public Function RemoveDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As System.Security.AccessControl.FileSystemRights, ByVal ControlType As System.Security.AccessControl.AccessControlType) As Boolean
        RemoveDirectorySecurity = True
        Try
            ' -- Create a new DirectoryInfo object
            Dim dInfo As New System.IO.DirectoryInfo(FileName)
            ' -- Get a DirectorySecurity object that represents the 
            ' -- current security settings
            Dim dSecurity As System.Security.AccessControl.DirectorySecurity = dInfo.GetAccessControl()
            ' -- Remove the FileSystemAccessRule from the security settings
            dSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(Account, Rights, ControlType))
            ' -- Set the new access settings
            dInfo.SetAccessControl(dSecurity)
        Catch ex As Exception
            RemoveDirectorySecurity = False
            gExMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The rule uses InheritanceFlags.None and PropagationFlags.None, so it applies to this key
    ''' only and not to its subkeys. rg must be opened with enough rights to change permissions, or
    ''' SetAccessControl throws and the function returns False.
    ''' </summary>
    Public Function AddRegistrySecurity(ByVal rg As Microsoft.Win32.RegistryKey, ByVal Account As String, ByVal Rights As System.Security.AccessControl.RegistryRights, ByVal ControlType As System.Security.AccessControl.AccessControlType) As Boolean
        AddRegistrySecurity = True
        Try
            ' -- Get a RegistrySecurity object that represents the 
            ' -- current security settings
            Dim rgSecurity As System.Security.AccessControl.RegistrySecurity = rg.GetAccessControl()
            ' -- Add the RegistryAccessRule to the security settings
            rgSecurity.AddAccessRule(New System.Security.AccessControl.RegistryAccessRule(Account, Rights, System.Security.AccessControl.InheritanceFlags.None, System.Security.AccessControl.PropagationFlags.None, ControlType))

            ' -- Set the new access settings
            rg.SetAccessControl(rgSecurity)
        Catch ex As Exception
            AddRegistrySecurity = False
            gExMessage = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Same read, change, write sequence as AddRegistrySecurity, and the ignored RemoveAccessRule
    ''' result has the same effect on the return value as in RemoveDirectorySecurity.
    ''' </summary>
    Public Function RemoveRegistrySecurity(ByVal rg As Microsoft.Win32.RegistryKey, ByVal Account As String, ByVal Rights As System.Security.AccessControl.RegistryRights, ByVal ControlType As System.Security.AccessControl.AccessControlType) As Boolean
        RemoveRegistrySecurity = True
        Try
            ' -- Get a RegistrySecurity object that represents the 
            ' -- current security settings
            Dim rgSecurity As System.Security.AccessControl.RegistrySecurity = rg.GetAccessControl()
            ' -- Remove the RegistryAccessRule from the security settings
            rgSecurity.RemoveAccessRule(New System.Security.AccessControl.RegistryAccessRule(Account, Rights, System.Security.AccessControl.InheritanceFlags.None, System.Security.AccessControl.PropagationFlags.None, ControlType))

            ' -- Set the new access settings
            rg.SetAccessControl(rgSecurity)
        Catch ex As Exception
            RemoveRegistrySecurity = False
            gExMessage = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Counterpart of Serialize: copies the bytes into a stream, rewinds it and reads one object
    ''' graph back using the same Persistence context. A null array or bad data throws to the
    ''' caller.
    ''' </summary>
    Public Function Deserialize(ByVal MyBytes() As Byte) As Object
        Deserialize = Nothing
        Using MyMemoryStream As New System.IO.MemoryStream(1000)
            MyMemoryStream.Write(MyBytes, 0, MyBytes.Length)
            Dim myFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Persistence))
            MyMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            Deserialize = myFormatter.Deserialize(MyMemoryStream)
        End Using
    End Function

    ''' <summary>
    ''' ToArray returns the whole buffer whatever the stream position is, so the Seek before it does
    ''' not change the result.
    ''' </summary>
    Public Function Serialize(ByVal obj As Object) As Byte()
        Using MyMemoryStream As New System.IO.MemoryStream(1000)
            Dim myFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Persistence))
            myFormatter.Serialize(MyMemoryStream, obj)
            MyMemoryStream.Seek(0, System.IO.SeekOrigin.Begin)
            Return MyMemoryStream.ToArray
        End Using
    End Function

#End Region

End Module
