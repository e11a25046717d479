' Shows an error in a message box titled with the product name. The text is built from the current
' Err object's number and description, plus whatever location and extra text are supplied.
Option Compare Text
Option Explicit On
Option Strict On

Module basErrorHandle
Public Sub ErrorHandle(ByRef Err_Renamed As ErrObject, Optional ByRef Line As Integer = 0, Optional ByRef ExtraInfo As String = "", Optional ByRef Procedure As String = "", Optional ByRef Module_Renamed As String = "")

   Dim strTitle As String
   Dim strMsg As String

   strTitle = "[" & My.Application.Info.ProductName & "] Error"
   strMsg = CStr(Err.Number) & ": " & Err.Description

   If Len(Procedure) > 0 Or Len(Module_Renamed) > 0 Or Line > 0 Then
      strMsg = strMsg & vbCrLf & "in " & Procedure & If(Len(Procedure) > 0 And Len(Module_Renamed) > 0, ", ", "") & Module_Renamed
      If Line > 0 Then strMsg = strMsg & " line " & Line
   End If
   If Len(ExtraInfo) > 0 Then strMsg = strMsg & vbCrLf & ExtraInfo

   MsgBox(strMsg, MsgBoxStyle.Exclamation, strTitle)

End Sub
End Module
