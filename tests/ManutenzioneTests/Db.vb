Imports System.IO
Imports ConfigurazioneCanali

' The SQL Server stand-in on a free 127.0.0.1 port, databases installed by ConfigurazioneDB's cInstallDB, with
' input T1 (MTBM 30 days, maintenance and calibration enabled) in ConfCanali.
Public Class Db
    Inherits StandIn

    Public Sub New()
        Dim inst As New ConfigurazioneDB.cInstallDB With {.ConnectionString = ConnStr("CEAMTF")}
        If Not inst.InstallaDatabase() Then Throw New InvalidOperationException(inst.ExMessage)
        Dim l As New cListaIngressi With {.ConnectionString = ConnStr}
        l.Inserisci(Sonda())
        If Not l.SalvaDati() Then Throw New InvalidOperationException(l.ExMessage)
    End Sub

    Public Shared Function Sonda() As cMainIngresso
        Return New cMainIngresso With {.ID = "T1", .Descrizione = "Cella 1", .Abilitato = True, .MTBM = 30,
            .AbilitaManutenzione = True, .AbilitaCalibrazione = True, .PrimaNotificaManutenzione = 48, .OgniNotificaManutenzione = 24}
    End Function

End Class
