' Dialog that lets the user choose whether activation goes over the internet or by telephone. The
' constructor preselects the radio button that matches the mode passed in. On bAvanti the checked
' button is written to Modo and the dialog closes with OK, while Cancel asks for confirmation
' before closing. UpdateLanguage swaps the captions and the confirmation text for a language's
' entries.
Imports ClassiBase

Partial Public Class fSceltaAttivazione
    Implements ILanguage
    Public Enum MODO_ATT
        MA_INTERNET
        MA_TELEFONO
    End Enum

    Dim mAbbandona As String = "Abbandonare la procedura di attivazione?"

    ''' <summary>
    ''' Set only when the user clicks bAvanti; read it after the dialog returns OK.
    ''' </summary>
    Public Modo As MODO_ATT

    Private Sub bAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnulla.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub bAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAvanti.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Any state other than rbInt checked counts as telephone.
        If Me.rbInt.Checked Then
            Me.Modo = MODO_ATT.MA_INTERNET
        Else
            Me.Modo = MODO_ATT.MA_TELEFONO
        End If
        Me.Close()

    End Sub

    Sub New(ByVal iModo As MODO_ATT)
        InitializeComponent()
        ' Any value other than MA_INTERNET preselects rbTel.
        If iModo = MODO_ATT.MA_INTERNET Then
            rbInt.Checked = True
        Else
            rbTel.Checked = True
        End If

    End Sub

    Private Sub fSceltaAttivazione_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any answer but Yes cancels the close and keeps the form open; OK results skip the
        ' prompt.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            Dim mbres As MsgBoxResult
            mbres = MsgBox(mAbbandona, MsgBoxStyle.Question + MsgBoxStyle.YesNo, Me.Text)
            If mbres <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If

    End Sub

    Private Sub fSceltaAttivazione_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage

        ' Generic button captions come from "Generali". The form-specific texts, including the
        ' confirmation prompt, come from the "fSceltaAttivazione" section when it is present.
        If Lang.SetSection("Generali") Then
            Me.bAnnulla.Text = Lang.CercaVoce("bAnnulla", Me.bAnnulla.Text)
            Me.bAvanti.Text = Lang.CercaVoce("bAvanti", Me.bAvanti.Text)
        End If

        If Lang.ContainsKey("fSceltaAttivazione") Then
            With Lang("fSceltaAttivazione")
                If .ContainsKey("Title") Then
                    Me.Text = .Item("Title").Valore
                End If
                If .ContainsKey("label1") Then
                    Me.Label1.Text = .Item("label1").Valore
                End If
                If .ContainsKey("Abbandona") Then
                    mAbbandona = .Item("Abbandona").Valore
                End If
                If .ContainsKey("rbInt") Then
                    Me.rbInt.Text = .Item("rbInt").Valore
                End If
                If .ContainsKey("rbTel") Then
                    Me.rbTel.Text = .Item("rbTel").Valore
                End If
            End With
        End If


    End Sub
End Class
