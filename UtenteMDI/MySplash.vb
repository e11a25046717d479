Public NotInheritable Class MySplash
    ''' <summary>
    ''' An empty assembly title falls back to the assembly file name without its extension.
    ''' </summary>
    Private Sub MySplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the application.
        If My.Application.Info.Title <> "" Then
            Me.ApplicationTitle.Text = My.Application.Info.Title
        Else
            Me.ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        Me.Version.Text = System.String.Format("Vers. {0}", My.Application.Info.Version.ToString)

        ' Copyright info.

        Me.Copyright.Text = My.Application.Info.Copyright

    End Sub
End Class
