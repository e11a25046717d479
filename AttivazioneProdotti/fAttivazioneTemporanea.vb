''' <summary>
''' Trial-licence dialog that shows how many days remain, or that the licence has expired, and
''' returns OK from 'Cambia Licenza' or Cancel on exit. The caller sets Days, which builds the info
''' label from the message fragment fields. UpdateLanguage swaps those fragments for translated ones
''' and rebuilds the label, so it may run before or after Days.
''' </summary>
Public Class fAttivazioneTemporanea
    Implements ClassiBase.ILanguage

    Private mExpStr As String = "La licenza di prova scadrà fra "
    Private mGiorni As String = " giorni. "
    Private mGiorno As String = " giorno. "
    Private mOtt As String = "Per ottenere una licenza permanente premere 'Cambia Licenza'"
    Private mLicExp As String = "La licenza di prova è scaduta. "
    ''' <summary>
    ''' Remaining trial days, where -1 means expired; it is 0 until Days is set, so a label built by
    ''' UpdateLanguage before then shows zero days.
    ''' </summary>
    Private mDays As Integer


    Public Property Days() As Integer
        Get
            Days = mDays
        End Get
        Set(ByVal Value As Integer)
            mDays = Value

            ' Picks the message: 1 uses the singular fragment, -1 the expired text, and any other
            ' value the plural; e.g. Days = 5 gives the expiry prefix, "5", " giorni. " and the
            ' hint to press 'Cambia Licenza'.
            Select Case mDays
                Case 1
                    lInfo.Text = mExpStr & mDays.ToString & mGiorno & mOtt
                Case 0
                    lInfo.Text = mExpStr & mDays.ToString & mGiorni & mOtt
                Case -1
                    lInfo.Text = mLicExp & mOtt
                Case Else

                    lInfo.Text = mExpStr & mDays.ToString & mGiorni & mOtt
            End Select

        End Set
    End Property


    Private Sub bAttiva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAttiva.Click
        ' OK tells the caller the user wants to switch to a permanent licence.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bEsci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEsci.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("Generali") Then
            Me.bEsci.Text = Lang.CercaVoce("bEsci", Me.bEsci.Text)

        End If
        If Lang.SetSection("fAttivazioneTemporanea") Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Me.bAttiva.Text = Lang.CercaVoce("CambiaLicenza", Me.bAttiva.Text)
            Me.mExpStr = Lang.CercaVoce("ExpStr", Me.mExpStr)
            Me.mLicExp = Lang.CercaVoce("LicExp", Me.mLicExp)
            Me.mGiorni = Lang.CercaVoce("Giorni", Me.mGiorni)
            Me.mGiorno = Lang.CercaVoce("Giorno", Me.mGiorno)
            Me.mOtt = Lang.CercaVoce("Ott", Me.mOtt)

        End If
        ' The label is rebuilt because it still holds text made from the fragments that were in
        ' place before translation; these cases must stay in step with the Days setter.
        Select Case mDays
            Case 1
                lInfo.Text = mExpStr & mDays.ToString & mGiorno & mOtt
            Case 0
                lInfo.Text = mExpStr & mDays.ToString & mGiorni & mOtt
            Case -1
                lInfo.Text = mLicExp & mOtt
            Case Else

                lInfo.Text = mExpStr & mDays.ToString & mGiorni & mOtt
        End Select

    End Sub
End Class
