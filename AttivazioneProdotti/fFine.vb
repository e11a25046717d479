' Shows the end result of an activation. The constructor picks the success or failure message from
' the result flag. UpdateLanguage can later replace the title, the button caption and both
' messages from the "fFine" section, then shows again the message that matches the stored flag.
' The only button just closes the form.
Imports ClassiBase

Public Class fFine
    Implements ILanguage

    Dim Res As Boolean
    Dim mSuccesso As String = "Attivazione effettuata con successo"
    Dim mNonRiuscita As String = "Attivazione non riuscita, contattare il servizio assistenza Ralravik."

    Public Sub New(ByVal result As Boolean)
        InitializeComponent()

        If result = True Then
            lInfo.Text = mSuccesso
        Else
            lInfo.Text = mNonRiuscita
        End If
        ' Kept so UpdateLanguage can choose the message again after translated texts replace the
        ' default Italian ones.
        Res = result
    End Sub

    Private Sub bFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFine.Click
        Me.Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        ' If the "fFine" section is missing, the form keeps its default texts.
        If Lang.ContainsKey("fFine") Then
            Dim CurSec As cLangSection = Lang("fFine")
            If CurSec.ContainsKey("bFine") Then bFine.Text = CurSec("bFine").Valore
            If CurSec.ContainsKey("Title") Then Me.Text = CurSec("Title").Valore
            If CurSec.ContainsKey("Successo") Then mSuccesso = CurSec("Successo").Valore
            If CurSec.ContainsKey("NonRiuscita") Then mNonRiuscita = CurSec("NonRiuscita").Valore

            If Res = True Then
                lInfo.Text = mSuccesso
            Else
                lInfo.Text = mNonRiuscita
            End If
        End If
    End Sub
End Class
