Imports System.Windows.Forms

Module Finestre
    ''' <summary>
    ''' Searches every descendant of c, not just its direct children, and returns the first control
    ''' with that name. It throws if no control has the name or if the match is not a T.
    ''' </summary>
    Function Ctl(Of T As Control)(ByVal c As Control, ByVal nome As String) As T
        Return CType(c.Controls.Find(nome, True)(0), T)
    End Function

    ''' <summary>
    ''' Looks only in tool strips named ToolStrip1, at any depth in the form, and returns the first
    ''' item with the wanted name. If no such strip holds it, it throws with the name as the
    ''' message.
    ''' </summary>
    Function Pulsante(ByVal f As Form, ByVal nome As String) As ToolStripItem
        For Each ts As ToolStrip In f.Controls.Find("ToolStrip1", True).OfType(Of ToolStrip)()
            If ts.Items.ContainsKey(nome) Then Return ts.Items(nome)
        Next
        Throw New ArgumentException(nome)
    End Function

    ' Runs body; a save dialog it opens gets the file name given and is confirmed. Any message box
    ' is closed and its text kept in messaggi.
    Sub ConDialoghi(ByVal body As Action, ByVal file As String, ByVal messaggi As List(Of String))
        ' This is a Forms timer, so Tick runs on the UI thread. It still fires while body is
        ' blocked inside a modal dialog, because that dialog pumps messages.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' The list is copied first, because closing a form while looping
                               ' changes OpenForms.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If Not f.Visible Then Continue For
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       ' The kept text joins the Text of every direct child,
                                       ' buttons included, so callers count the messages rather
                                       ' than compare them.
                                       messaggi.Add(String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                       ' Setting DialogResult on a modal form closes it.
                                       f.DialogResult = DialogResult.OK
                                   ElseIf f.GetType().Name = "DialogForm" AndAlso f.AcceptButton IsNot Nothing Then
                                       For Each c As ComboBox In AllControls(f).OfType(Of ComboBox)()
                                           ' Only an editable box of exactly the ComboBox type
                                           ' gets the file name; derived combo boxes are left
                                           ' alone.
                                           If c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown Then c.Text = file
                                       Next
                                       f.AcceptButton.PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            body()
        Finally
            ' The timer is stopped even if body throws, so it cannot close dialogs opened by later
            ' code.
            t.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree lazily, each control before its own descendants.
    ''' </summary>
    Private Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Module
