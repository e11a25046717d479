' Holds a single shared Metabase instance, built on first use of the type and reached only through
' Value.
Option Explicit On

Imports CALRAVEL.Metabase
Imports PowerMeterWrapperLib.PowerMeterNodes

Public Class Metabase
    Inherits CALRAVEL.Metabase.Meta

    Private Shared _value As New Metabase()

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Value() As Metabase

        Get
            Return _value
        End Get
    End Property
End Class
