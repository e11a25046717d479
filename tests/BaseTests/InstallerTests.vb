Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' The web installer's Commit (CustomActionWeb), with Mono's registry and a local event log in a temporary folder.
' Not run beside the window test: setting variables races with the display lookup.
<Collection("Ambiente")>
Public Class InstallerTests
    <Fact>
    Public Sub CommitCreatesTheEventSourceOfTheWebServer()
        Dim tmp As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "inst-" & Guid.NewGuid().ToString("N"))).FullName
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(tmp, "reg"))
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(tmp, "log"))
        Registry.LocalMachine.CreateSubKey("Software\Ralravik\Telecontrollo").SetValue("PathWeb", tmp & "/")
        Dim inst As New CustomActionWeb.cCustomActionWeb With {.Context = New InstallContext()}
        Assert.False(EventLog.SourceExists("Ralravik Telecontrollo Web Server"))
        Dim stato As New Hashtable
        inst.Install(stato)
        ' Granting rights on the Images folder needs Windows: the message that says so is answered.
        Dim risposta As New Timer With {.Interval = 100}
        AddHandler risposta.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = DialogResult.OK)
        risposta.Start()
        inst.Commit(stato)
        risposta.Stop()
        Assert.True(EventLog.SourceExists("Ralravik Telecontrollo Web Server"))
    End Sub
End Class
