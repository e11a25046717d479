''' <summary>
''' One row of the event log report crLog.
''' </summary>
Public Class cLogStampa
    Private mTempo As String
    Private mEvento As String

    Public Property Tempo() As String
        Get
            Return mTempo
        End Get
        Set(ByVal value As String)
            mTempo = value
        End Set
    End Property

    Public Property Evento() As String
        Get
            Return mEvento
        End Get
        Set(ByVal value As String)
            mEvento = value
        End Set
    End Property
End Class
