''' <summary>
''' Dialog that asks for a serial key, pre-filled with the constructor's argument, and reports the
''' user's choice through DialogResult. OK means a non-blank key was entered and is stored trimmed
''' in SK, Yes means go back, and Cancel means abandon. Any close that leaves Cancel as the result
''' must first be confirmed, otherwise the form stays open. UpdateLanguage overrides button texts,
''' captions and messages with entries from a language object.
''' </summary>
Public Class fSerialKey
    Implements ClassiBase.ILanguage
    ''' <summary>
    ''' Set only on the OK path; it keeps its previous value after Cancel or Yes.
    ''' </summary>
    Public SK As String
    Dim mInserisci As String = "Inserire la Serial Key"
    Dim mMsgBoxCap As String = "Attenzione"
    Dim mAbbandona As String = "Abbandonare la procedura di attivazione?"

    Private Sub bAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnulla.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub bAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAvanti.Click
        ' Blank or whitespace-only input shows a message and leaves the dialog open with no result
        ' set.
        If tbSK.Text.Trim() = "" Then
            MsgBox(mInserisci, vbInformation, mMsgBoxCap)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            SK = tbSK.Text.Trim()
            Me.Close()
        End If
    End Sub

    Private Sub fSerialKey_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Compares against MsgBoxResult.Cancel, which has the same value as DialogResult.Cancel.
        ' Answering No sets e.Cancel so the dialog stays open.
        If Me.DialogResult = MsgBoxResult.Cancel Then
            If MsgBox(mAbbandona, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub fSerialKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub New(ByVal iSK As String)
        InitializeComponent()
        tbSK.Text = iSK
    End Sub

    Private Sub bIndietro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bIndietro.Click
        ' Yes is used as the signal to go back to the previous step, distinct from OK and Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Each entry falls back to the current text, so missing keys keep the built-in defaults.
        If Lang.SetSection("Generali") Then
            bAnnulla.Text = Lang.CercaVoce("bAnnulla", bAnnulla.Text)
            bAvanti.Text = Lang.CercaVoce("bAvanti", bAvanti.Text)
            bIndietro.Text = Lang.CercaVoce("bIndietro", bIndietro.Text)

            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If

        ' Form-specific texts are replaced only when their key exists.
        If Lang.ContainsKey("fSerialKey") Then
            With (Lang.Item("fSerialKey"))
                If .ContainsKey("Title") Then Me.Text = .Item("Title").Valore
                If .ContainsKey("label1") Then Label1.Text = .Item("label1").Valore

                If .ContainsKey("Abbandona") Then mAbbandona = .Item("Abbandona").Valore
                If .ContainsKey("Inserisci") Then mInserisci = .Item("Inserisci").Valore
            End With
        End If
    End Sub
End Class
