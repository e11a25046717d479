' Keeps one shared Metabase instance, reachable only through Value because the constructor is
' private.
Option Strict On
Option Explicit On

Imports CALRAVEL.Metabase

Namespace NodesSmart1Wired.Metabase
Public Class MatabaseDriver
	Public DriverName As String
End Class


Public Class Metabase
	Inherits Meta

	Private Shared _value As New Metabase
	Public Shared ReadOnly Property Value() As Metabase
		Get
			Return _value
		End Get
	End Property

	Private Sub New()
		MyBase.New()

	End Sub

End Class
End Namespace
