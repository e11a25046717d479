' Provides a condition guard that throws on failure, and one shared instance created when the type
' initializes; the type initializer also hooks a do-nothing process-exit handler.
Imports System
Namespace Exceptions
Public Class ExceptionGlobals
    Public Shared Sub Check(ByVal Cond As Boolean, ByVal AnErrNumber As Integer, ByVal AnErrDescr As String)
        ' A true condition returns quietly, while a false one throws with AnErrDescr as the
        ' message.
        If Not Cond Then Throw New System.ApplicationException(AnErrDescr)
    End Sub

    '*** Lib init/terminate ***
    Private Shared Sub ProcessExit(ByVal sender As Object, ByVal e As System.EventArgs)
        'NO-OP
    End Sub

    'Global static instance
    Private Shared m_Value As New ExceptionGlobals()

    Public Shared ReadOnly Property Value() As ExceptionGlobals
        Get
            Return m_Value
        End Get
    End Property

    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf ProcessExit
    End Sub

End Class
End Namespace
