''' <summary>
''' What the maintenance module reads from a probe, input or output alike. Notice times are in
''' hours, MTBM in days.
''' </summary>
Public Interface IManutenzione
    ReadOnly Property ID() As String
    ReadOnly Property Descrizione() As String
    ReadOnly Property Abilitato() As Boolean
    ReadOnly Property Gruppi() As SortedList
    ReadOnly Property AbilitaManutenzione() As Boolean
    ReadOnly Property AbilitaCalibrazione() As Boolean
    ReadOnly Property PrimaNotificaManutenzione() As Integer
    ReadOnly Property OgniNotificaManutenzione() As Integer
    ReadOnly Property InviaMailManutenzione() As Boolean
    ReadOnly Property InviaSmsManutenzione() As Boolean
    ReadOnly Property InManutenzione() As Boolean
    ReadOnly Property InCalibrazione() As Boolean
    ReadOnly Property MTBM() As Integer
End Interface
