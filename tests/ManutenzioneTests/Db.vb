Imports System.IO
Imports ConfigurazioneCanali

' The SQL Server stand-in on a free 127.0.0.1 port, databases installed by 040's cInstallDB, with
' input T1 (MTBM 30 days, maintenance and calibration enabled) in ConfCanali.
Public Class Db
    Implements IDisposable

    Private mServer As Process
    Public ReadOnly ConnStr As String

    Public Sub New()
        Dim dati As String = Path.Combine(Path.GetTempPath(), "man-" & Guid.NewGuid().ToString("N"))
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" --data ""{1}"" --port 0 --browser-port 0", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "SqlServer", "SqlServer.exe"), dati))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        mServer = Process.Start(psi)
        Dim porta As String = Text.RegularExpressions.Regex.Match(mServer.StandardOutput.ReadLine(), "127\.0\.0\.1:(\d+)").Groups(1).Value
        Dim inst As New ConfigurazioneDB.cInstallDB With {.ConnectionString = "Data Source=127.0.0.1," & porta & ";Initial Catalog=CEAMTF;User ID=sa;Password=sa"}
        If Not inst.InstallaDatabase() Then Throw New InvalidOperationException(inst.ExMessage)
        ConnStr = inst.ConnStrDb(ConfigurazioneDB.cInstallDB.DB_CONF)
        Dim l As New cListaIngressi With {.ConnectionString = ConnStr}
        l.Inserisci(Sonda())
        If Not l.SalvaDati() Then Throw New InvalidOperationException(l.ExMessage)
    End Sub

    Public Shared Function Sonda() As cMainIngresso
        Return New cMainIngresso With {.ID = "T1", .Descrizione = "Cella 1", .Abilitato = True, .MTBM = 30,
            .AbilitaManutenzione = True, .AbilitaCalibrazione = True, .PrimaNotificaManutenzione = 48, .OgniNotificaManutenzione = 24}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mServer.Kill()
        mServer.WaitForExit()
    End Sub
End Class
