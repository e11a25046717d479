' Attaches HTML Help to one Windows Forms form. Pressing F1 on the form, or clicking an optional
' help button, opens the form's help file through the shared CHtmlHelp from basHtmlHelp. Init must
' run first, because it stores the form handle and resolves the help path that every later call
' uses. When the form closes, the CHtmlHelp that created this handler is told to drop it. Unless
' the close is cancelled, Terminate then closes the help windows opened for this form's handle and
' releases the form and button.
Option Compare Text
Option Explicit On
Option Strict Off

Imports System.ComponentModel

Public Class CFormHtmlHelpHandler
   Private Const mcstrModuleName As String = "CFormHtmlHelpHandler"
   ''' <summary>
   ''' WithEvents makes the KeyDown and Closing handlers below follow whatever form is assigned
   ''' here, and setting it to Nothing detaches them.
   ''' </summary>
   Private WithEvents mfrm As System.Windows.Forms.Form
   Private WithEvents mcmdHelp As System.Windows.Forms.Button
   Private mstrHelpFullPath As String
   ''' <summary>
   ''' Form handle captured once in Init; it matches this form's entries in CHtmlHelp's list of
   ''' opened help windows.
   ''' </summary>
   Private mHwnd As Integer
   Private mobjParent As CHtmlHelp
   Private mfTerminated As Boolean

   Public Sub Init(ByRef rfrm As System.Windows.Forms.Form, Optional ByRef rcmdHelp As System.Windows.Forms.Button = Nothing, Optional ByVal vstrHelpFileNameOrFullPath As String = "", Optional ByRef robjParent As CHtmlHelp = Nothing, Optional ByVal vfKeyPreview As Boolean = True)
      On Error GoTo Error_Renamed
      
      mfrm = rfrm
      ' With KeyPreview on, the form sees F1 before the focused control does.
      mfrm.KeyPreview = vfKeyPreview
      mHwnd = mfrm.Handle.ToInt32
      mfTerminated = False
      
      If Not rcmdHelp Is Nothing Then mcmdHelp = rcmdHelp
      ' An empty name falls back to the module-wide HelpFile; otherwise a bare name is resolved
      ' against AppPath.
      If Len(vstrHelpFileNameOrFullPath) = 0 Then
         mstrHelpFullPath = basHtmlHelp.HelpFile
      Else
         mstrHelpFullPath = basHtmlHelp.HelpFileFullPath(vstrHelpFileNameOrFullPath)
      End If
      mobjParent = robjParent
      
   Exit Sub
Error_Renamed:
   ErrorHandle(Err, Erl, , "Init", mcstrModuleName)
   Resume ExitRoutine
ExitRoutine:
   End Sub

   Public Sub Terminate()
      On Error GoTo ErrorHandler

      ' The flag makes repeated calls, such as one from Closing after an explicit call, do
      ' nothing.
      If Not mfTerminated Then
         basHtmlHelp.HTMLHelp.CloseHelpWindows(mHwnd)
         mcmdHelp = Nothing
         mfrm = Nothing
         mfTerminated = True
      End If


      GoTo ExitHandler
ErrorHandler:
      ErrorHandle(Err, Erl, , "Terminate", mcstrModuleName)
      GoTo ExitHandler
ExitHandler:

   End Sub

   Private Sub mcmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mcmdHelp.Click
      On Error GoTo Error_Renamed

      ' The button shows the contents tab and then the topic for context id 10, the same call F1
      ' makes.
      basHtmlHelp.HTMLHelp.OpenTOC(mstrHelpFullPath, mHwnd)

      OpenHelp()
      Exit Sub
Error_Renamed:
      ErrorHandle(Err, Erl, , "mcmdHelp_Click", mcstrModuleName)
      Resume ExitRoutine
ExitRoutine:
   End Sub

   Private Sub mfrm_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles mfrm.KeyDown
      Dim KeyCode As Short = eventArgs.KeyCode
      Dim Shift As Short = eventArgs.KeyData \ &H10000
      'no Keypreview test!!!!
      On Error GoTo Error_Renamed
      If KeyCode = System.Windows.Forms.Keys.F1 Then
         OpenHelp()
         KeyCode = 0
         eventArgs.Handled = True
      End If
      Exit Sub
Error_Renamed:
      ErrorHandle(Err, Erl, , "mfrm_KeyDown", mcstrModuleName)
      Resume ExitRoutine
ExitRoutine:
   End Sub

   Private Sub mfrm_Closing(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles mfrm.Closing
      ' Cancel is held as Short, so True becomes -1 and False 0, which is why it is compared with
      ' vbFalse below.
      Dim Cancel As Short = CShort(eventArgs.Cancel)
      Dim rfrm As System.Windows.Forms.Form
      On Error GoTo Error_Renamed

      ' The parent removes this handler from its collection by form handle; clearing mobjParent
      ' keeps that from happening twice.
      If Not mobjParent Is Nothing Then
         rfrm = mfrm
         mobjParent.FormClosing(rfrm)
         mfrm = rfrm
         mobjParent = Nothing
      End If
      If Cancel = vbFalse Then Terminate()
      Exit Sub
Error_Renamed:
      ErrorHandle(Err, Erl, , "mfrm_QueryUnload", mcstrModuleName)
      Resume ExitRoutine
ExitRoutine:
      eventArgs.Cancel = CBool(Cancel)
   End Sub

   Private Sub OpenHelp()
      ' Errors from the help call are ignored, so a failed call never reaches ErrorHandle.
      On Error Resume Next
      basHtmlHelp.HTMLHelp.OpenContext(10, mstrHelpFullPath, mHwnd)

   End Sub

End Class
