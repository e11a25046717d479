''' <summary>
''' Loads the currently active alarms into a collection of cAllarme, reading AllarmiAttivi joined to
''' Utenti so each alarm carries its user name, in ascending AA_DataOra order. The inner join leaves
''' out any alarm whose AA_Utente matches no US_ID. For each row RiempiCampi keeps AA_IDAllarme as
''' the ID, trims the text columns, passes AA_TipoAll through StringToAllarm, and maps database
''' nulls to defaults: Date.MinValue for a missing acceptance or end time, 0 for a missing code and
''' an empty string for a missing description, user or note. CompilaParametri is empty, so no
''' command parameters are filled.
''' </summary>
Public Class cListaAllarmiAttivi
    Inherits ClassiBase.cMyTableCollPlus(Of cAllarme, Integer)

    Public Overrides Function CaricaDati() As Boolean
        Dim ris As Boolean = True
        SelectQuery = "SELECT AA_IDAllarme,AA_DataOra,AA_IDIngresso,AA_TipoAll,AA_DataOraAcc,AA_DataOraFine,AA_Codice,AA_Descr,US_Nome,AA_Note FROM AllarmiAttivi inner join Utenti on AA_Utente=US_ID order by AA_DataOra"
        ris = MyBase.CaricaDati
        Return ris
    End Function

    Protected Overrides Sub CompilaParametri(ByVal p As cAllarme, ByVal Comm As System.Data.SqlClient.SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As cAllarme, ByVal myRow As System.Data.DataRow)
        With p
            .ID = myRow("AA_IDAllarme")
            .TempoInizio = myRow("AA_DataOra")
            .Ingresso = myRow("AA_IDIngresso").ToString.Trim
            .TipoAllarme = StringToAllarm(myRow("AA_TipoAll").ToString.Trim)
            If IsDBNull(myRow("AA_DataOraAcc")) Then
                .TempoAccettazione = Date.MinValue
            Else
                .TempoAccettazione = myRow("AA_DataOraAcc")
            End If
            If IsDBNull(myRow("AA_DataOraFine")) Then
                .TempoFine = Date.MinValue
            Else
                .TempoFine = myRow("AA_DataOraFine")
            End If
            If IsDBNull(myRow("AA_Codice")) Then
                .Codice = 0
            Else
                .Codice = myRow("AA_Codice")
            End If
            If IsDBNull(myRow("AA_Descr")) Then
                .ErrDescr = ""
            Else
                .ErrDescr = myRow("AA_Descr").ToString.Trim
            End If
            If IsDBNull(myRow("US_Nome")) Then
                .Utente = ""
            Else
                .Utente = myRow("US_Nome").ToString.Trim
            End If
            If IsDBNull(myRow("AA_Note")) Then
                .Note = ""
            Else
                .Note = myRow("AA_Note").ToString.Trim
            End If
        End With
    End Sub
End Class
