' Wraps the HTML Help API exported by HHCtrl.ocx and tracks the help windows it opens. Each Open
' method resolves the help file through basHtmlHelp.HelpFileFullPath and makes one API call. A
' positive result is recorded as a caller-handle/help-handle pair, so CloseHelpWindows can later
' close help windows for one caller form or for all callers. The constructor initializes the help
' system and keeps the returned cookie, and the terminate routine closes the remaining windows and
' uninitializes with that cookie. The class also owns CFormHtmlHelpHandler objects keyed by form
' handle; InitFormHelpHandler creates them and FormClosing removes them when the form reports it
' is closing.
Option Compare Text
Option Explicit On
Option Strict On

Public Class CHtmlHelp
   Private Const mcstrModuleName As String = "CHtmlHelp"

   ''' <summary>
   ''' All four declarations call the same export, ordinal 14, and differ only in the type of the
   ''' last argument: integer, string, search query or cookie by reference.
   ''' </summary>
   Private Declare Function HTMLHelp Lib "HHCtrl.ocx" Alias "#14" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
   Private Declare Function HTMLHelpS Lib "HHCtrl.ocx" Alias "#14" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer
   Private Declare Function HTMLHelpSearch Lib "HHCtrl.ocx" Alias "#14" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByRef dwData As HH_FTS_QUERY) As Integer
   Private Declare Function HTMLHelpCookie Lib "HHCtrl.ocx" Alias "#14" (ByVal hWndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByRef dwData As Integer) As Integer

   Private Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
   Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer

   ''' <summary>
   ''' Laid out to match the search query structure the API reads when showing the search tab;
   ''' cbStruct must hold its size.
   ''' </summary>
   Private Structure HH_FTS_QUERY
      Public cbStruct As Integer ' Sizeof structure in bytes.
      Public fUniCodeStrings As Integer ' TRUE if all strings are unicode.
      Public pszSearchQuery As String ' String containing the search query.
      Public iProximity As Integer ' Word proximity.
      Public fStemmedSearch As Integer ' TRUE for StemmedSearch only.
      Public fTitleOnly As Integer ' TRUE for Title search only.
      Public fExecute As Integer ' TRUE to initiate the search.
      Public pszWindow As String ' Window to display in
   End Structure
   ''' <summary>
   ''' Command codes passed as uCommand; HH_DISPLAY_TOPIC and HH_HELP_FINDER share the value 0.
   ''' </summary>
   Private Const HH_DISPLAY_TOPIC As Short = &H0s
   Private Const HH_HELP_FINDER As Short = &H0s
   Private Const HH_DISPLAY_TOC As Short = &H1s
   Private Const HH_DISPLAY_INDEX As Short = &H2s
   Private Const HH_DISPLAY_SEARCH As Short = &H3s
   Private Const HH_SET_WIN_TYPE As Short = &H4s
   Private Const HH_GET_WIN_TYPE As Short = &H5s
   Private Const HH_GET_WIN_HANDLE As Short = &H6s
   Private Const HH_ENUM_INFO_TYPE As Short = &H7s
   Private Const HH_SET_INFO_TYPE As Short = &H8s
   Private Const HH_SYNC As Short = &H9s
   Private Const HH_RESERVED1 As Short = &HAs
   Private Const HH_RESERVED2 As Short = &HBs
   Private Const HH_RESERVED3 As Short = &HCs
   Private Const HH_KEYWORD_LOOKUP As Short = &HDs
   Private Const HH_DISPLAY_TEXT_POPUP As Short = &HEs
   Private Const HH_HELP_CONTEXT As Short = &HFs
   Private Const HH_TP_HELP_CONTEXTMENU As Short = &H10s
   Private Const HH_TP_HELP_WM_HELP As Short = &H11s
   Private Const HH_CLOSE_ALL As Short = &H12s
   Private Const HH_ALINK_LOOKUP As Short = &H13s
   Private Const HH_GET_LAST_ERROR As Short = &H14s
   Private Const HH_ENUM_CATEGORY As Short = &H15s
   Private Const HH_ENUM_CATEGORY_IT As Short = &H16s
   Private Const HH_RESET_IT_FILTER As Short = &H17s
   Private Const HH_SET_INCLUSIVE_FILTER As Short = &H18s
   Private Const HH_SET_EXCLUSIVE_FILTER As Short = &H19s
   Private Const HH_INITIALIZE As Short = &H1Cs
   Private Const HH_UNINITIALIZE As Short = &H1Ds
   Private Const HH_PRETRANSLATEMESSAGE As Short = &HFDs
   Private Const HH_SET_GLOBAL_PROPERTY As Short = &HFCs
   Private Const WM_CLOSE As Short = &H10s


   Private mstrHelpFullPath As String
   ''' <summary>
   ''' Strings of the form caller_help, e.g. "1234_5678" for help window 5678 opened for form 1234;
   ''' AddHWND writes them and CloseHelpWindows parses them.
   ''' </summary>
   Private mcolHWNDs As Microsoft.VisualBasic.Collection
   ''' <summary>
   ''' Filled by HH_INITIALIZE in the constructor; if it stays zero, no uninitialize call is made.
   ''' </summary>
   Private mlngCookie As Integer

   ''' <summary>
   ''' CFormHtmlHelpHandler objects keyed by the form handle string; the collection keeps each
   ''' handler referenced while its form is open.
   ''' </summary>
   Private mcolFormsHelpHandlers As Microsoft.VisualBasic.Collection

   Private mfTerminated As Boolean


   Public Sub OpenTOC(ByVal vstrHelpFileNameOrFullPath As String, Optional ByVal vlngCallerHWND As Integer = 0)
      ' As in the other public Open and Close methods here, any error simply ends the call with no
      ' message.
      On Error GoTo Error_Renamed

      OpenTIS(vstrHelpFileNameOrFullPath, vlngCallerHWND, HH_DISPLAY_TOC)

      Exit Sub
Error_Renamed:
   End Sub

   Public Sub OpenIndex(ByVal vstrHelpFileNameOrFullPath As String, Optional ByVal vlngCallerHWND As Integer = 0, Optional ByVal vstrIndexKeyWord As String = "")
      On Error GoTo Error_Renamed

      OpenTIS(vstrHelpFileNameOrFullPath, vlngCallerHWND, HH_DISPLAY_INDEX, vstrIndexKeyWord)

      Exit Sub
Error_Renamed:
   End Sub

   Public Sub OpenSearch(ByVal vstrHelpFileNameOrFullPath As String, Optional ByVal vlngCallerHWND As Integer = 0)
      On Error GoTo Error_Renamed

      OpenTIS(vstrHelpFileNameOrFullPath, vlngCallerHWND, HH_DISPLAY_SEARCH)

      Exit Sub
Error_Renamed:
   End Sub

   ''' <summary>
   ''' Shared by the three tab methods. It picks the API overload by display option: index takes a
   ''' keyword string, search takes a query structure, and contents takes a plain 0.
   ''' </summary>
   Private Sub OpenTIS(ByVal vstrHelpFileNameOrFullPath As String, ByVal vlngCallerHWND As Integer, ByVal vlngDisplayOption As Integer, Optional ByVal vstrKeyWord As String = "")
      Dim lngResult As Integer
      Dim udtHFTS_QUERY As HH_FTS_QUERY
      On Error GoTo Error_Renamed

      vstrHelpFileNameOrFullPath = basHtmlHelp.HelpFileFullPath(vstrHelpFileNameOrFullPath)

      If vlngDisplayOption = HH_DISPLAY_INDEX Then
         lngResult = HTMLHelpS(vlngCallerHWND, vstrHelpFileNameOrFullPath, vlngDisplayOption, vstrKeyWord)
      ElseIf vlngDisplayOption = HH_DISPLAY_SEARCH Then
         ' Search settings are Unicode strings, an empty query, no proximity, stemming or
         ' title-only limit, and fExecute set.
         udtHFTS_QUERY.cbStruct = Len(udtHFTS_QUERY)
         udtHFTS_QUERY.fUniCodeStrings = 1
         udtHFTS_QUERY.pszSearchQuery = ""
         udtHFTS_QUERY.iProximity = 0
         udtHFTS_QUERY.fStemmedSearch = 0
         udtHFTS_QUERY.fTitleOnly = 0
         udtHFTS_QUERY.fExecute = 1
         udtHFTS_QUERY.pszWindow = ""
         lngResult = HTMLHelpSearch(vlngCallerHWND, vstrHelpFileNameOrFullPath, vlngDisplayOption, udtHFTS_QUERY)
      Else
         lngResult = HTMLHelp(vlngCallerHWND, vstrHelpFileNameOrFullPath, vlngDisplayOption, 0)
      End If
      ' A zero result means no window was opened, so nothing is recorded.
      If lngResult <> 0 Then AddHWND(vlngCallerHWND, lngResult)

      Exit Sub
Error_Renamed:
   End Sub

   Public Sub OpenTopic(ByVal vstrTopicFileName As String, ByVal vstrHelpFileNameOrFullPath As String, Optional ByVal vlngCallerHWND As Integer = 0)
      Dim lngResult As Integer
      On Error GoTo Error_Renamed

      vstrHelpFileNameOrFullPath = basHtmlHelp.HelpFileFullPath(vstrHelpFileNameOrFullPath)
      lngResult = HTMLHelpS(vlngCallerHWND, vstrHelpFileNameOrFullPath, HH_DISPLAY_TOPIC, vstrTopicFileName)
      If lngResult <> 0 Then AddHWND(vlngCallerHWND, lngResult)

      Exit Sub
Error_Renamed:
   End Sub

   Public Sub OpenContext(ByVal vlngHelpContextId As Integer, ByVal vstrHelpFileNameOrFullPath As String, Optional ByVal vlngCallerHWND As Integer = 0)
      Dim lngResult As Integer
      On Error GoTo Error_Renamed

      vstrHelpFileNameOrFullPath = basHtmlHelp.HelpFileFullPath(vstrHelpFileNameOrFullPath)
      ' The context id goes as the integer data of HH_HELP_CONTEXT.
      lngResult = HTMLHelp(vlngCallerHWND, vstrHelpFileNameOrFullPath, HH_HELP_CONTEXT, vlngHelpContextId)

      If lngResult <> 0 Then AddHWND(vlngCallerHWND, lngResult)

      Exit Sub
Error_Renamed:
   End Sub

   ''' <summary>
   ''' A caller handle of 0 matches every entry, which is how CloseAll closes all windows.
   ''' </summary>
   Public Sub CloseHelpWindows(Optional ByVal vlngCallerHWND As Integer = 0)
      Dim lngHWnd As Integer
      Dim lngHelpHWnd As Integer
      Dim lngIndex As Integer
      On Error GoTo Error_Renamed

      If mcolHWNDs.Count > 0 Then
         ' Walks backwards so that removing item lngIndex leaves the indexes still to be visited
         ' unchanged.
         For lngIndex = mcolHWNDs.Count To 1 Step -1
            Dim strItem As String = CStr(mcolHWNDs.Item(lngIndex))
            ' Val reads the leading digits and stops at the underscore, so "1234_5678" gives 1234,
            ' and Mid after the underscore gives 5678.
            lngHWnd = CInt(Val(strItem))
            lngHelpHWnd = CInt(Mid(strItem, InStr(strItem, "_") + 1))
            If lngHWnd = vlngCallerHWND Or vlngCallerHWND = 0 Then
               ' A help window that is no longer a window is skipped, but its entry is still
               ' removed.
               If IsWindow(lngHelpHWnd) <> 0 Then
                  SendMessage(lngHelpHWnd, WM_CLOSE, 0, 0)
                  ' DoEvents pumps pending messages after each close, before the next entry is
                  ' handled.
                  System.Windows.Forms.Application.DoEvents()
               End If
               mcolHWNDs.Remove(lngIndex)
            End If
         Next
      End If

      Exit Sub
Error_Renamed:
   End Sub

   Public Sub CloseAll()
      On Error GoTo Error_Renamed
      
      CloseHelpWindows()

      Exit Sub
Error_Renamed:
   End Sub

   Private Sub AddHWND(ByVal vlngCallerHWND As Integer, ByVal vlngHelpHWND As Integer)
      ' Only positive handles are stored, so a negative result from the API is dropped.
      If vlngHelpHWND > 0 Then mcolHWNDs.Add(CStr(vlngCallerHWND) & "_" & CStr(vlngHelpHWND))
   End Sub

   Private Sub Class_Initialize_Renamed()
      mcolHWNDs = New Microsoft.VisualBasic.Collection
      
      ' The cookie comes back by reference in mlngCookie; "0" is passed as the file argument.
      HTMLHelpCookie(0, CStr(0), HH_INITIALIZE, mlngCookie)

      mcolFormsHelpHandlers = New Microsoft.VisualBasic.Collection
   End Sub
   Public Sub New()
      MyBase.New()
      Class_Initialize_Renamed()
   End Sub

   Private Sub Class_Terminate_Renamed()

      ' mfTerminated makes a second terminate call do nothing.
      If Not mfTerminated Then

         CloseAll()

         If mlngCookie <> 0 Then 'If value is returned, initialization was successful.
            HTMLHelp(0, CStr(0), HH_UNINITIALIZE, mlngCookie)
         End If

         mfTerminated = True

         mcolHWNDs = Nothing

      End If

   End Sub

   Public Sub InitFormHelpHandler(ByRef rfrm As System.Windows.Forms.Form, ByRef rcmdHelp As System.Windows.Forms.Button, Optional ByVal vfKeyPreview As Boolean = True)
      Dim objFormHelpHandler As CFormHtmlHelpHandler
      On Error GoTo Error_Renamed

      objFormHelpHandler = New CFormHtmlHelpHandler
      objFormHelpHandler.Init(rfrm, rcmdHelp, "", Me, vfKeyPreview)
      ' Keyed by the form handle string. A second handler for the same open form makes Add raise
      ' an error, which goes to ErrorHandle.
      mcolFormsHelpHandlers.Add(objFormHelpHandler, CStr(rfrm.Handle.ToInt32))

      Exit Sub
Error_Renamed:
      ErrorHandle(Err, Erl, , "InitFormHelpHandler", mcstrModuleName)
      Resume ExitRoutine
ExitRoutine:
   End Sub

   Public Sub FormClosing(ByRef rfrm As System.Windows.Forms.Form)
      On Error GoTo Error_Renamed

      ' Uses the same key as InitFormHelpHandler; an unknown form raises an error that ends the
      ' call silently.
      mcolFormsHelpHandlers.Remove(CStr(rfrm.Handle.ToInt32))

      Exit Sub
Error_Renamed:
   End Sub

End Class
