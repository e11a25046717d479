' Form helpers for the tests: controls by name, and message boxes answered as a user would.
Friend Module Finestre
    Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ' Runs body, closing each message box it opens with risposta; returns how many were shown.
    Function Messaggi(body As Action, Optional risposta As DialogResult = DialogResult.OK) As Integer
        Dim n As Integer = 0, visto As Form = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm")
                               If f IsNot Nothing AndAlso f IsNot visto Then visto = f : n += 1 : f.BeginInvoke(Sub() f.DialogResult = risposta)
                           End Sub
        t.Start()
        Try
            body()
        Finally
            t.Stop()
        End Try
        Return n
    End Function
End Module
