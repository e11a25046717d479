Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Diagnostics

<RunInstaller(True)> Public Class cCustomActionWeb
    Inherits System.Configuration.Install.Installer

    ' Installer overrides - do not modify

    'Installer overrides definition

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    'UserInstaller overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Do any initialisation after InitializeComponent() call.

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand)> _
    Public Overrides Sub Commit(ByVal mySavedState As System.Collections.IDictionary)
        MyBase.Commit(mySavedState)

        AutorizzaCartella()
        ImpostaRegistroPerLog()
        ImpostaDotNet()
    End Sub

    Public Sub AddDirectorySecurity(ByVal FileName As String, ByVal Account As String, ByVal Rights As System.Security.AccessControl.FileSystemRights, ByVal ControlType As System.Security.AccessControl.AccessControlType)
        ' Create a new DirectoryInfo object.
        Dim dInfo As New DirectoryInfo(FileName)

        ' Get a DirectorySecurity object that represents the current security settings.
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()

        ' Add the FileSystemAccessRule to the security settings. 
        dSecurity.AddAccessRule(New FileSystemAccessRule(Account, Rights, ControlType))

        ' Set the new access settings.
        dInfo.SetAccessControl(dSecurity)
    End Sub

    Private Sub AutorizzaCartella()
        'Questo chiave di registro dovrebbe esistere, perchè dipende dalle procedure del RegisterDll 
        Dim pathDLL As Object
        pathDLL = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "PathWeb", Nothing) 'C:\Inetpub

        If pathDLL Is Nothing Then
            MsgBox("Register key not found!")
            Exit Sub
        End If

        Try
            'Autorizzazioni alla cartella Images, anche sotto Vista!!! Only the web server's worker
            ' processes (the IIS_IUSRS group, S-1-5-32-568) may change what the folder holds.
            Dim iisUsers As String = New SecurityIdentifier("S-1-5-32-568").Translate(GetType(NTAccount)).Value
            AddDirectorySecurity(pathDLL.ToString + "Images\", iisUsers, FileSystemRights.Modify, AccessControlType.Allow)
        Catch ex As Exception
            MsgBox("Unable to set permissions for the Images folder. " + ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ImpostaDotNet()
        'Questo chiave di registro dovrebbe esistere, perchè dipende dalle procedure del RegisterDll 
        Dim pathDLL As Object
        pathDLL = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Ralravik\Telecontrollo", "PathWeb", Nothing) 'C:\Inetpub

        If pathDLL Is Nothing Then
            MsgBox("Register key not found!")
            Exit Sub
        End If

        Try
            If Me.Context.Parameters.Count > 0 Then
                'Lancio un comando per registrare il virtual directory al .NET 2.0
                Dim tSite As String = Me.Context.Parameters("ts")
                Dim tVDir As String = Me.Context.Parameters("tv")

                If tSite.StartsWith("/LM/") Then tSite = tSite.Substring(4) 'taglio il /LM/

                Dim spsi As New ProcessStartInfo
                spsi.FileName = Path.Combine(Environment.GetEnvironmentVariable("SystemRoot"), "Microsoft.NET\Framework\v2.0.50727\aspnet_regiis.exe")
                spsi.Arguments = String.Format("-s ""{0}/ROOT/{1}""", tSite.Replace("""", ""), If(tVDir, "").Replace("""", ""))

                spsi.CreateNoWindow = True
                spsi.UseShellExecute = False
                Dim myProc As Process = Process.Start(spsi)
                myProc.WaitForExit(10000)
            End If
        Catch ex As Exception
            MsgBox("Unable to set .NET 2.0 for the virtual directory. " + ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub ImpostaRegistroPerLog()
        Try
            Dim sSource As String = "Ralravik Telecontrollo Web Server"

            If Not EventLog.SourceExists(sSource) Then
                'creates the source in a log of the same name
                EventLog.CreateEventSource(sSource, sSource)
            End If
        Catch ex As Exception
            MsgBox("Error Log Register: " + ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
