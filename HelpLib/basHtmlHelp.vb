' Holds the process-wide help settings and the single shared CHtmlHelp, which the HTMLHelp
' property creates on first use. HelpFileFullPath turns a help file name into a path: empty input
' uses HelpFile, text containing a slash or backslash is kept as given, and a bare name is
' appended to AppPath.
Option Compare Text
Option Explicit On
Option Strict On

Public Module basHtmlHelp
   Private Const mcstrModuleName As String = "basHtmlHelp"

   Private mobjHTMLHelp As CHtmlHelp

   Public ReadOnly Property HTMLHelp() As CHtmlHelp
      Get
         If mobjHTMLHelp Is Nothing Then mobjHTMLHelp = New CHtmlHelp
         HTMLHelp = mobjHTMLHelp
      End Get
   End Property

   Public Function HelpFileFullPath(ByVal vstrHelpFileNameOrFullPath As String) As String
      If Len(vstrHelpFileNameOrFullPath) = 0 Then vstrHelpFileNameOrFullPath = HelpFile
      If InStr(vstrHelpFileNameOrFullPath, "\", CompareMethod.Text) > 0 Or InStr(vstrHelpFileNameOrFullPath, "/", CompareMethod.Text) > 0 Then
         HelpFileFullPath = vstrHelpFileNameOrFullPath
      Else
         ' For example, "app.chm" becomes AppPath & "app.chm" with no separator added, so AppPath
         ' must end with one.
         HelpFileFullPath = AppPath & vstrHelpFileNameOrFullPath
      End If
   End Function

   Private mHelpFile As String
   Public Property HelpFile() As String
      Get
         HelpFile = mHelpFile
      End Get
      Set(ByVal value As String)
         mHelpFile = value
      End Set
   End Property

   Private mAppPath As String
   Public Property AppPath() As String
      Get
         ' Defaults once to the application base directory unless a value was set first.
         If mAppPath Is Nothing Then mAppPath = AppDomain.CurrentDomain.BaseDirectory
         AppPath = mAppPath
      End Get
      Set(ByVal value As String)
         mAppPath = value
      End Set
   End Property

End Module
