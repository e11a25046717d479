''' <summary>
''' Tells that the stored data changed since they were loaded: OK saves anyway, No reloads them
''' (local changes are lost), Cancel does nothing.
''' </summary>
Public Class fModificheDlg
    Implements ILanguage

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fModificheDlg") Then
            Me.Text = Lang.CercaVoce("Titolo", Me.Text)
            lMessaggio.Text = Lang.CercaVoce("lMessaggio", lMessaggio.Text)
            bSalva.Text = Lang.CercaVoce("bSalva", bSalva.Text)
            bRicarica.Text = Lang.CercaVoce("bRicarica", bRicarica.Text)
        End If
        If Lang.SetSection("Generali") Then
            bAnnulla.Text = Lang.CercaVoce("bCancel", bAnnulla.Text)
        End If
    End Sub
End Class
