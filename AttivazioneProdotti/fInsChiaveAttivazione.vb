' Dialog that shows a 20-character activation password in blocks of five and collects the
' activation key the user types. The constructor picks either the first-entry message or the
' wrong-key message. It stores the password and that choice so UpdateLanguage can rebuild the
' label in another language later. The caller reads DialogResult, which is OK, Yes for going back,
' or Cancel. After OK it reads MyActKey, while a Cancel close asks for confirmation first.
Imports ClassiBase

Partial Public Class fInsChiaveAttivazione
    Implements ILanguage

    ''' <summary>
    ''' Set only by bAvanti to the trimmed text of tbKey1; read it after the dialog returns OK.
    ''' </summary>
    Public MyActKey As String
    ''' <summary>
    ''' Copy of the constructor's iCorr flag, used by UpdateLanguage to choose which message to
    ''' rebuild.
    ''' </summary>
    Dim res As Boolean
    Dim mActPass As String
    ''' <summary>
    ''' Default Italian texts that UpdateLanguage may replace with entries from the form's language
    ''' section.
    ''' </summary>
    Dim mPassword As String = "La password di attivazione da comunicare all'operatore è: "
    Dim mChiaveNonCorr As String = "Chiave di attivazione non corretta! La password di attivazione da comunicare all'operatore è: "
    Dim mMsgBoxCap As String = "Attenzione"
    Dim mAbbandona As String = "Abbandonare la procedura di attivazione?"
    Dim mChiaveLen As String = "La lunghezza della chiave di attivazione è di 20 caratteri."
    Private Sub bAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAvanti.Click
        Dim k As String

        ' Trim drops leading and trailing spaces from the typed key; no length or format check is
        ' made here.
        k = tbKey1.Text.Trim

        MyActKey = k

        ' Return that user clicked OK
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Closing with OK passes FormClosing without the confirmation prompt.
        Me.Close()
    End Sub

    Private Sub bAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnulla.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub fInsChiaveAttivazione_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a Cancel result asks for confirmation; any answer but Yes sets e.Cancel so the
        ' dialog stays open.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Dim mbres As MsgBoxResult
            mbres = MsgBox(mAbbandona, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text)
            If mbres <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub fInsChiaveAttivazione_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub


    ''' <summary>
    ''' iActPass must have at least 20 characters, else Substring throws
    ''' ArgumentOutOfRangeException, and characters past the 20th are not shown. For example
    ''' "ABCDEFGHIJKLMNOPQRST" appears as "ABCDE FGHIJ KLMNO PQRST" on the line after the message.
    ''' </summary>
    Sub New(ByVal iActPass As String, ByVal iCorr As Boolean, ByVal iActKey As String)
        InitializeComponent()

        ' True means a first entry with an empty box; False means the previous key was wrong, so
        ' iActKey is put back into tbKey1 for the user to correct.
        If iCorr Then
            lInfo.Text = mPassword & _
                          Chr(13) & Chr(10) & _
                          iActPass.Substring(0, 5) & " " & _
                          iActPass.Substring(5, 5) & " " & _
                          iActPass.Substring(10, 5) & " " & _
                          iActPass.Substring(15, 5)
            tbKey1.Text = ""
        Else
            lInfo.Text = mChiaveNonCorr & _
                          Chr(13) & Chr(10) & _
                          iActPass.Substring(0, 5) & " " & _
                          iActPass.Substring(5, 5) & " " & _
                          iActPass.Substring(10, 5) & " " & _
                          iActPass.Substring(15, 5)
            tbKey1.Text = iActKey
        End If
        ' Kept so UpdateLanguage can redraw lInfo with translated text.
        res = iCorr
        mActPass = iActPass
    End Sub

    Private Sub bIndietro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bIndietro.Click
        ' Yes is the result for going back a step; it is neither OK nor Cancel, so no confirmation
        ' is asked and MyActKey is left unchanged.
        DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage

        ' Shared "Generali" entries are applied first, and CercaVoce gets the current text as its
        ' fallback. The form's own section, read next, overrides MsgBoxCap when it has that entry.
        If Lang.SetSection("Generali") Then
            Me.bAnnulla.Text = Lang.CercaVoce("bAnnulla", Me.bAnnulla.Text)
            Me.bIndietro.Text = Lang.CercaVoce("bIndietro", Me.bIndietro.Text)
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If

        If Lang.ContainsKey("fInsChiaveAttivazione") Then
            With Lang("fInsChiaveAttivazione")
                If .ContainsKey("Title") Then
                    Me.Text = .Item("Title").Valore
                End If
                If .ContainsKey("label1") Then
                    Me.Label1.Text = .Item("label1").Valore
                End If
                If .ContainsKey("bAvanti") Then
                    Me.bAvanti.Text = .Item("bAvanti").Valore
                End If
                If .ContainsKey("MsgBoxCap") Then
                    mMsgBoxCap = .Item("MsgBoxCap").Valore
                End If
                If .ContainsKey("Abbandona") Then
                    mAbbandona = .Item("Abbandona").Valore
                End If
                If .ContainsKey("ChiaveNonCorr") Then
                    mChiaveNonCorr = .Item("ChiaveNonCorr").Valore
                End If
                If .ContainsKey("ChiaveLen") Then
                    mChiaveLen = .Item("ChiaveLen").Valore
                End If
                If .ContainsKey("Password") Then
                    mPassword = .Item("Password").Valore
                End If
                ' Rebuilds lInfo the same way as the constructor so the password line follows the
                ' translated message; this happens only when the form's section exists.
                If res Then
                    lInfo.Text = mPassword & _
                                  Chr(13) & Chr(10) & _
                                  mActPass.Substring(0, 5) & " " & _
                                  mActPass.Substring(5, 5) & " " & _
                                  mActPass.Substring(10, 5) & " " & _
                                  mActPass.Substring(15, 5)
                Else
                    lInfo.Text = mChiaveNonCorr & _
                                  Chr(13) & Chr(10) & _
                                  mActPass.Substring(0, 5) & " " & _
                                  mActPass.Substring(5, 5) & " " & _
                                  mActPass.Substring(10, 5) & " " & _
                                  mActPass.Substring(15, 5)
                End If
            End With
        End If

    End Sub
End Class
