' Dialog for choosing a start and end date-time; it closes with OK only when the start is strictly
' earlier than the end, and its captions can be replaced from a language source.
Imports ClassiBase
Imports System.Resources

Public Class fImpostaIntervallo
    Implements ILanguage

    Private mPrec As String = "la data/ora di inzio deve essere precedente a quella di fine."
    ''' <summary>
    ''' The culture's short date pattern with a four-digit year cut to two, so "dd/MM/yyyy" becomes
    ''' "dd/MM/yy"; patterns without "yyyy" stay unchanged.
    ''' </summary>
    Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")


#Region "Codice stratto"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Equal values are rejected too, so the range must have positive length; the dialog stays
        ' open for correction.
        If dtpInizio.Value >= dtpFine.Value Then
            MsgBox(mPrec, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region

#Region "Lingua"
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("fImpostaIntervallo") Then
            mPrec = Lang.CercaVoce("Prec", mPrec)
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Me.Label1.Text = Lang.CercaVoce("label1", Me.Label1.Text)
            Me.Label2.Text = Lang.CercaVoce("label2", Me.Label2.Text)
        End If
        ' The Cancel caption comes from the shared "Generali" section, while the OK caption is
        ' left as designed.
        If Lang.SetSection("Generali") Then
            Me.Cancel_Button.Text = Lang.CercaVoce("bCancel", Me.Cancel_Button.Text)
        End If
    End Sub
#End Region

    Private Sub fImpostaIntervallo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both pickers show the date plus 24-hour time with seconds.
        dtpInizio.CustomFormat = mDateFormat & " HH:mm:ss"
        dtpFine.CustomFormat = mDateFormat & " HH:mm:ss"
    End Sub
End Class
