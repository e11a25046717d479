''' <summary>
''' ? > Informazioni: the program's name, version, copyright and description, read from the
''' assembly through My.Application.Info.
''' </summary>
Public Class MyInfo
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Format templates with one {0} slot. UpdateLanguage may replace them, so it must run before
    ''' Load, because Load fills the labels only once.
    ''' </summary>
    Private mVersione As String = "Versione {0}"
    Private mInfo As String = "Informazioni su {0}"

    Private Sub MyInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        With My.Application.Info
            ' An empty Title falls back to the assembly name without its extension, and that name
            ' also stands in for an empty ProductName below.
            Dim titolo As String = If(.Title <> "", .Title, IO.Path.GetFileNameWithoutExtension(.AssemblyName))
            Text = String.Format(mInfo, titolo)
            lProdotto.Text = If(.ProductName <> "", .ProductName, titolo)
            lVersione.Text = String.Format(mVersione, .Version.ToString)
            lCopyright.Text = .Copyright
            lSocieta.Text = .CompanyName
            tbDescrizione.Text = .Description
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' The templates change only when the MyInfo section is found; otherwise the current ones
        ' stay.
        If Lang.SetSection("MyInfo") Then
            mVersione = Lang.CercaVoce("Versione", mVersione)
            mInfo = Lang.CercaVoce("Info", mInfo)
        End If
    End Sub

End Class
