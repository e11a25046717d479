''' <summary>
''' The event log report (rows of cLogStampa, formula fields Tempo and Evento for the headers).
''' </summary>
Public Class crLog
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Return "crLog.rpt"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
End Class
