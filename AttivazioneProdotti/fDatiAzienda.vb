''' <summary>
''' Activation step that asks for a person's name and a company name and hands them back through the
''' public Nome and Azienda fields. The constructor pre-fills both boxes and labels the forward
''' button either as final activation or as a next step. It remembers that choice in MyBool so
''' UpdateLanguage can relabel the button with translated text. The form closes with OK after
''' validation, Yes to go back, or Cancel, and a Cancel close asks for confirmation first.
''' </summary>
Public Class fDatiAzienda
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Filled with trimmed text only when the dialog closes with OK, so read them only after that
    ''' result.
    ''' </summary>
    Public Nome As String
    Public Azienda As String

    Private mNomeNullo As String = "Il campo Nome non può essere vuoto."
    Private mAziendaNulla As String = "Il campo Azienda non può essere vuoto."
    Private mMsgBoxCap As String = "Attenzione"
    Private mAbbandona As String = "Abbandonare la procedura di attivazione?"
    Private mAttiva As String = "Attiva"
    Private mAvanti As String = "Avanti"

    Private Sub bAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAvanti.Click
        ' Whitespace-only input counts as empty. The name is checked before the company, so only
        ' the first missing field is reported and the form stays open.
        If tbNome.Text.Trim = "" Then
            MsgBox(mNomeNullo, vbInformation, mMsgBoxCap)
        ElseIf tbAzienda.Text.Trim = "" Then
            MsgBox(mAziendaNulla, vbInformation, mMsgBoxCap)
        Else
            Nome = tbNome.Text.Trim
            Azienda = tbAzienda.Text.Trim
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub


    Private Sub bAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAnnulla.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub fDatiAzienda_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only Cancel closes ask for confirmation, and any answer but Yes keeps the form open; OK
        ' and Yes closes pass straight through.
        If DialogResult = Windows.Forms.DialogResult.Cancel Then
            Dim mRes As MsgBoxResult

            mRes = MsgBox(mAbbandona, vbYesNo Or vbQuestion, Me.Text)
            If mRes <> MsgBoxResult.Yes Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub fDatiAzienda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Sub New(ByVal mInt As Boolean, ByVal mNome As String, ByVal mAzienda As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If mInt = True Then
            ' Uses the built-in Italian labels because no language has been applied yet;
            ' UpdateLanguage sets them again from MyBool.
            bAvanti.Text = mAttiva
        Else
            bAvanti.Text = mAvanti
        End If
        MyBool = mInt

        tbNome.Text = mNome
        tbAzienda.Text = mAzienda


    End Sub
    Dim MyBool As Boolean

    Private Sub bIndietro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bIndietro.Click
        ' Yes signals a return to the previous step and skips the abandon prompt in FormClosing.
        DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("fDatiAzienda") Then
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            label1.Text = Lang.CercaVoce("label1", label1.Text)
            label2.Text = Lang.CercaVoce("label2", label2.Text)
            label3.Text = Lang.CercaVoce("label3", label3.Text)
            mNomeNullo = Lang.CercaVoce("NomeNullo", mNomeNullo)
            mAziendaNulla = Lang.CercaVoce("AziendaNulla", mAziendaNulla)
            mAbbandona = Lang.CercaVoce("Abbandona", mAbbandona)
            mAttiva = Lang.CercaVoce("Attiva", mAttiva)
            mAvanti = Lang.CercaVoce("Avanti", mAvanti)
        End If
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
            bAnnulla.Text = Lang.CercaVoce("bAnnulla", bAnnulla.Text)
            bIndietro.Text = Lang.CercaVoce("bIndietro", bIndietro.Text)
        End If
        If MyBool = True Then
            bAvanti.Text = mAttiva
        Else
            bAvanti.Text = mAvanti
        End If

    End Sub
End Class
