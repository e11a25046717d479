' Singleton Meta instance: the private constructor blocks outside creation, and Value returns the
' one shared object.
Imports CALRAVEL.Metabase
Imports Peldedor.Galvalia

Public Class Metabase
    Inherits Meta

    Private Shared _value As New Metabase

    Public Shared ReadOnly Property Value() As Metabase
        Get
            Return _value
        End Get
    End Property

    Private Sub New()
    End Sub

End Class
