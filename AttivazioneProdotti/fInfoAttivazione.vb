' Dialog that says whether the product is activated and, on its main button, returns OK to ask for
' activation or a licence change, or Cancel on exit. The constructor fills the message and the
' name, company and licence labels from the active flag and strings passed in. UpdateLanguage
' later fetches new captions from the "Generali" and "fInfoAttivazione" sections and uses the
' stored flag to pick the button caption and message that apply.
Imports ClassiBase

Public Class fInfoAttivazione
    Implements ILanguage

    Dim res As Boolean
    Dim mStrLicenza As String = "Questo prodotto è concesso in licenza a:"
    Dim mNonAttivo As String = "Il prodotto non è ancora attivato. Per attivarlo premere 'Attiva'"
    Dim mStrLic As String = "Licenza: "

    ''' <summary>
    ''' Setting DialogResult before Close lets a ShowDialog caller tell Attiva apart from Esci.
    ''' </summary>
    Private Sub bAttiva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAttiva.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsci.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Kept so UpdateLanguage can rebuild the licence label with a translated prefix.
    ''' </summary>
    Dim mLicenza As String

    Public Sub New(ByVal mActive As Boolean, ByVal mNome As String, ByVal mAzienda As String, ByVal iLicenza As String)
        InitializeComponent()

        mLicenza = iLicenza
        If mActive = True Then
            lInfo.Text = mStrLicenza
            bAttiva.Text = "Cambia Licenza"
            lNome.Visible = True
            ' An empty name or company is shown as "Trial", for example an active licence with no
            ' owner data.
            If mNome = "" Then
                lNome.Text = "Trial"
            Else
                lNome.Text = mNome
            End If
            lAzienda.Visible = True
            If mAzienda = "" Then
                lAzienda.Text = "Trial"
            Else
                lAzienda.Text = mAzienda
            End If
            lLicenza.Visible = True
            lLicenza.Text = mStrLic & mLicenza
        Else
            lInfo.Text = mNonAttivo
            lNome.Visible = False
            lAzienda.Visible = False
            lLicenza.Visible = False
            bAttiva.Text = "Attiva"
        End If
        ' UpdateLanguage uses this flag to choose between the active and not-active texts.
        res = mActive
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("Generali") Then
            bEsci.Text = Lang.CercaVoce("bEsci", bEsci.Text)
            ' Only a not-active form takes the general "bAttiva" caption. An active form gets its
            ' button text from the "CambiaLicenza" entry below.
            If res = False Then bAttiva.Text = Lang.CercaVoce("bAttiva", bAttiva.Text)
        End If
        If Lang.SetSection("fInfoAttivazione") Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            mStrLicenza = Lang.CercaVoce("Licenza", mStrLicenza)
            mNonAttivo = Lang.CercaVoce("NonAttivo", mNonAttivo)
            mStrLic = Lang.CercaVoce("Licenza2", mStrLic)

            If res = True Then bAttiva.Text = Lang.CercaVoce("CambiaLicenza", bAttiva.Text)
            If res = True Then
                lInfo.Text = mStrLicenza
            Else
                lInfo.Text = mNonAttivo
            End If
            ' Rebuilt for either flag, so the hidden licence label of a not-active form also gets
            ' the translated prefix.
            lLicenza.Text = mStrLic & mLicenza
        End If
    End Sub
End Class
