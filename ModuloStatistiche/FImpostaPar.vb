' Dialog for setting a distribution's minimum, maximum, interval count and interval width, keeping
' the four numeric fields consistent with each other. Changing the minimum, maximum or count
' recomputes the width as (max - min) / count, and changing the width recomputes the maximum as
' min + count * width. Recalculation is enabled only once the form's Load event has run. OK
' accepts the values only when the minimum is below the maximum, and UpdateLanguage swaps captions
' and messages from the language sections.
Imports ClassiBase

Public Class fImpostaPar
    Implements ILanguage

    Property Decimals() As Integer
        Get
            Decimals = mDecimals
        End Get
        Set(ByVal value As Integer)

            ' The interval count field is not touched, so its decimal places stay unchanged.
            mDecimals = value

            nudMinDistr.DecimalPlaces = value
            nudMaxDistr.DecimalPlaces = value
            nudAmpInt.DecimalPlaces = value
        End Set
    End Property


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Equal values are rejected too, and the dialog stays open so the user can correct them.
        If nudMinDistr.Value >= nudMaxDistr.Value Then
            MsgBox(mMinMaxDistr, MsgBoxStyle.Exclamation, mMsgBoxCap)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub nudMinDistr_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMinDistr.ValueChanged
        CalcolaAmpiezzaIntervalli()
    End Sub

    Private Sub nudMaxDistr_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMaxDistr.ValueChanged
        CalcolaAmpiezzaIntervalli()
    End Sub

    Private Sub nudIntDistr_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudIntDistr.ValueChanged
        CalcolaAmpiezzaIntervalli()
    End Sub

    Private Sub nudAmpInt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAmpInt.ValueChanged
        CalcolaMaxDistr()
    End Sub

    Private Sub CalcolaAmpiezzaIntervalli()
        If mLoad = True Then
            Try
                ' Example: min 0, max 10, count 4 gives width 2.5. A count of zero raises a
                ' Decimal division error, which is caught and shown.
                Dim nuovoValore As Decimal = (Me.nudMaxDistr.Value - Me.nudMinDistr.Value) / Me.nudIntDistr.Value
                ' Setting the width fires its ValueChanged handler, so CalcolaMaxDistr runs next.
                ' With 0 + 4 * 2.5 = 10 the maximum is unchanged, so the chain ends there.
                Me.nudAmpInt.Value = nuovoValore
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
            End Try
        End If
    End Sub

    Private Sub CalcolaMaxDistr()
        If mLoad = True Then
            Try
                ' The result is rounded to the maximum field's decimal places. A result outside
                ' that field's range throws, and the catch reports it.
                Dim nuovoValore As Decimal = Math.Round(Me.nudMinDistr.Value + (Me.nudIntDistr.Value * Me.nudAmpInt.Value), Me.nudMaxDistr.DecimalPlaces)
                Me.nudMaxDistr.Value = nuovoValore
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, mMsgBoxCap)
            End Try
        End If
    End Sub

    Private mDecimals As Integer = 0

    'Variabili relative ai messaggi di MsgBox
    Dim mLoad As Boolean = False
    Dim mMsgBoxCap As String = "Ralravik Telecontrollo"
    Dim mMinMaxDistr As String = "Il minimo della distribuzione deve essere minore del massimo della distribuzione"

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        If Lang.SetSection("Generali") = True Then
            ' Valorizzazione dei bottoni.
            Me.Cancel_Button.Text = Lang.CercaVoce("bCancel", Me.Cancel_Button.Text)

            'variabili relative ai messaggi di MsgBox
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If

        If Lang.SetSection("fImpostaPar") = True Then
            ' Valorizzazione della testata e delle etichette dei controlli.       
            Me.Text = Lang.CercaVoce("Title", Me.Text)
            Me.lMinDist.Text = Lang.CercaVoce("lMinDist", Me.lMinDist.Text)
            Me.lMaxDist.Text = Lang.CercaVoce("lMaxDist", Me.lMaxDist.Text)
            Me.lIntDistr.Text = Lang.CercaVoce("lIntDistr", Me.lIntDistr.Text)
            Me.lAmpInt.Text = Lang.CercaVoce("lAmpInt", Me.lAmpInt.Text)

            'Valorizzazione delle variabili relative ai messaggi di msgBox
            mMinMaxDistr = Lang.CercaVoce("MinMaxDistr", mMinMaxDistr)
        End If
    End Sub

    Private Sub fImpostaPar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' From here on, each field change runs the calculations.
        mLoad = True
    End Sub
End Class
