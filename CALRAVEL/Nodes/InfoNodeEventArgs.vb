' Carries a status or progress message for node events; the one-argument constructor marks it as a
' plain message with zero percent and no progress.
Namespace Nodes
Public Class InfoNodeEventArgs
    Inherits EventArgs
    Public Msg As String
    Public Percent As Integer
    Public Progress As Boolean
    Public Sub New(ByVal msg As String)
        Me.Msg = msg
        Me.Percent = 0
        Me.Progress = False
    End Sub
    Public Sub New(ByVal msg As String, ByVal percent As Integer, ByVal progress As Boolean)
        Me.Msg = msg
        Me.Percent = percent
        Me.Progress = progress
    End Sub
End Class
End Namespace
