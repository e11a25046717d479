' Shows every digital input in ListaIngressi.Tipi as a grid row of ID and level, and keeps the
' levels up to date. Load adds one row per digital input and starts Timer1. Each tick runs
' Aggiorna, which finds rows by the ID in their first cell and rewrites the second cell through
' Ingr2Dig. Closing the form stops the timer.
Option Strict On

Public Class fDigital
    Private mThread As System.Threading.Thread

    Private Sub fDigital_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stopping the timer keeps Aggiorna from running again while the form is closing.
        Timer1.Enabled = False
    End Sub

    Private Sub fDigital_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The grid is rebuilt from scratch, so loading the form again does not duplicate rows.
        dgwDig.Rows.Clear()
        For Each MyI As ConfigurazioneCanali.cMainIngresso In ListaIngressi.Tipi.Values
            If MyI.TipoIngresso = ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.DIGITALE Then
                dgwDig.Rows.Add(MyI.ID, Ingr2Dig(MyI))
            End If
        Next
        dgwDig.ClearSelection()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' A ComResult below zero gives an empty string, so the cell shows no level. Otherwise a
    ''' DigitalValue above 0 gives "H" and 0 or below gives "L". For example, ComResult 0 with
    ''' DigitalValue 1 shows "H".
    ''' </summary>
    Private Function Ingr2Dig(ByVal MyI As ConfigurazioneCanali.cMainIngresso) As String
        Dim Valore As String
        Valore = ""
        If MyI.ComResult >= 0 Then
            If MyI.DigitalValue > 0 Then
                Valore = "H"
            Else
                Valore = "L"
            End If
        End If
        Return Valore
    End Function

    Public Delegate Sub AggiornaDelegate()
    Private Sub Esegui()
        Dim bkV As AggiornaDelegate
        While True
            bkV = New AggiornaDelegate(AddressOf Me.Aggiorna)
            Me.Invoke(bkV)
            System.Threading.Thread.Sleep(100)
        End While

    End Sub

    Private Sub Aggiorna()
        For Each MyI As ConfigurazioneCanali.cMainIngresso In ListaIngressi.Tipi.Values
            If MyI.TipoIngresso = ConfigurazioneCanali.cIngresso.TIPO_INGRESSO.DIGITALE Then
                For Each R As DataGridViewRow In dgwDig.Rows
                    ' Rows are matched by the text of the ID in column 0, and an input with no
                    ' matching row is left out.
                    If R.Cells(0).Value.ToString = MyI.ID Then
                        R.Cells(1).Value = Ingr2Dig(MyI)
                    End If
                Next
            End If
        Next
        dgwDig.ClearSelection()
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is turned off during the update so ticks cannot overlap, then turned back on.
        Timer1.Enabled = False
        Dim bkV As AggiornaDelegate
        bkV = New AggiornaDelegate(AddressOf Me.Aggiorna)
        Me.Invoke(bkV)
        Timer1.Enabled = True

    End Sub
End Class
