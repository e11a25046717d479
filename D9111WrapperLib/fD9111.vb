' Shows a window for a device with eight digital outputs and a reset command. Each output appears
' as a checkbox and is written back to the device on demand. On load the form looks up nine device
' variables and starts a read of the outputs. tmrRead then polls until output 1 reports a polled
' value, and all eight states are copied into the checkboxes once. While that first read is
' pending, the controls are disabled and the title and Label1 say it is updating. Each write
' blocks the UI thread until the device task completes, and failures are shown in a message box.
Imports Peldedor.Galvalia.Nodes
Imports Peldedor.Galvalia.Nodes.Devices
Imports Peldedor.Adranon
Imports Peldedor.Galvalia.Nodes.Vars
Imports CALRAVEL.Nodes.Devices
Imports Peldedor.Calcara.Threading
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Calcara.Events

Public Class fD9111
    Inherits CALRAVEL.Nodes.Devices.DeviceWindow

    Private _unloading As Boolean = False
    Private _title As String
    Private _varOutOldMonitorStatus(7) As CALRAVEL.Nodes.Vars.VAR_MON
    Private _varOutOldvalue(7) As Boolean
    ''' <summary>
    ''' Index i holds the variable with ID VAR_DIGITALOUTPUT_(i+1), so index 0 is output 1 and pairs
    ''' with cbOut1 and btnSetOut1.
    ''' </summary>
    Private _varDigOut(7) As CALRAVEL.Nodes.Vars.Var
    Private _varReset As CALRAVEL.Nodes.Vars.Var

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler Me.Load, AddressOf fSM1WPT100DL_Load
    End Sub

    ''' <summary>
    ''' This handler is wired in the constructor with AddHandler rather than Handles. tmrRead.Start
    ''' has to come after SetUpdating(True), because that call goes through EnableCtls(False), which
    ''' sets tmrRead.Enabled to False.
    ''' </summary>
    Private Sub fSM1WPT100DL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            _d_UpdateUI = AddressOf UpdateUI
            _title = Me.Text
            For i As Integer = 0 To 7
                _varDigOut(i) = _device.Vars.ItemFromID("VAR_DIGITALOUTPUT_" & (i + 1))
            Next
            _varReset = _device.Vars.ItemFromID("VAR_RESET")
            ' The read is not awaited; UpdateUI copies the stored output states once they arrive.
            _varDigOut(0).Read(New ArrayList)
            SetUpdating(True)
            tmrRead.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub fSM1WPT100DL_FormClosing(ByVal sender As Object, ByRef e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Destroy runs only for a CloseReason other than UserClosing, so a close started by the
        ' user leaves _unloading False.
        If e.CloseReason <> CloseReason.UserClosing Then
            Destroy()
        End If

    End Sub

    Private Sub Destroy()
        ' The flag lets tmrRead_Tick disable the controls and return instead of updating the UI.
        _unloading = True
        EnableCtls(False)
    End Sub

    Private Sub tmrRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRead.Tick
        Try
            If _unloading Then
                EnableCtls(False)
                Exit Sub
            End If
            ' UpdateUI runs through the delegate cached at load, and any exception it raises is
            ' swallowed here.
            InvocationHelper(Of d_UpdateUI).Invoke(_d_UpdateUI)
        Catch ex As Exception

        End Try
    End Sub

    Private Delegate Sub d_UpdateUI()

    Private _d_UpdateUI As d_UpdateUI

    Private _firstTime As Boolean = True
    Private Sub UpdateUI()
        Try
            ' Readiness is judged from output 1 alone, and the other seven values are taken as
            ' they stand at that moment. Binary2Bool maps 0 to unchecked and any other byte to
            ' checked, so a value of 1 checks the box. If CByte fails, the exception is swallowed,
            ' _firstTime stays True and the next tick tries again.
            If _varDigOut(0).PolledValueAcquired And _firstTime Then
                cbOut1.Checked = Binary2Bool(CByte(_varDigOut(0).Value))
                cbOut2.Checked = Binary2Bool(CByte(_varDigOut(1).Value))
                cbOut3.Checked = Binary2Bool(CByte(_varDigOut(2).Value))
                cbOut4.Checked = Binary2Bool(CByte(_varDigOut(3).Value))
                cbOut5.Checked = Binary2Bool(CByte(_varDigOut(4).Value))
                cbOut6.Checked = Binary2Bool(CByte(_varDigOut(5).Value))
                cbOut7.Checked = Binary2Bool(CByte(_varDigOut(6).Value))
                cbOut8.Checked = Binary2Bool(CByte(_varDigOut(7).Value))

                _firstTime = False
                tmrRead.Stop()
            End If
            ' SetUpdating(False) calls EnableCtls(True), which sets tmrRead.Enabled back to True.
            ' Ticks therefore continue after the Stop above, and each later tick only reapplies
            ' the idle state.
            If Not _firstTime Then
                SetUpdating(False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True shows the busy state: controls and timer disabled and the title suffixed with " -
    ''' updating...". False restores the stored title, hides Label1 and re-enables the controls and
    ''' the timer.
    ''' </summary>
    Private Sub SetUpdating(ByVal flag As Boolean)
        EnableCtls(Not flag)
        If flag Then
            Me.Text = _title & " - updating..."
            Label1.Text = "updating..."
            Label1.Visible = True
        Else
            Me.Text = _title
            Label1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This also drives tmrRead.Enabled, so any caller that toggles the controls starts or stops
    ''' polling as well.
    ''' </summary>
    Private Sub EnableCtls(ByVal flag As Boolean)
        btnSetOut1.Enabled = flag
        btnSetOut2.Enabled = flag
        btnSetOut3.Enabled = flag
        btnSetOut4.Enabled = flag
        btnSetOut5.Enabled = flag
        btnSetOut6.Enabled = flag
        btnSetOut7.Enabled = flag
        btnSetOut8.Enabled = flag

        btnResetDevice.Enabled = flag

        cbOut1.Enabled = flag
        cbOut2.Enabled = flag
        cbOut3.Enabled = flag
        cbOut4.Enabled = flag
        cbOut5.Enabled = flag
        cbOut6.Enabled = flag
        cbOut7.Enabled = flag
        cbOut8.Enabled = flag

        tmrRead.Enabled = flag
    End Sub

    Private Sub btnResetDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetDevice.Click
        Try
            Dim args As New ArrayList()

            Label1.Text = "executing command..."
            Label1.Visible = True
            ' Refresh repaints before the blocking wait below, since the UI thread cannot paint
            ' while WaitForComplete holds it.
            Refresh()
            btnResetDevice.Enabled = False
            ' The reset variable is written with the single argument 0.
            args.Add(0)
            Dim ar As TaskAsyncResult = _varReset.Write(args)
            TaskAsyncResult.WaitForComplete(ar)
            If Not ar.Success Then
                ' Rethrowing sends device errors to the same message box as local exceptions.
                Throw ar.Error
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Label1.Visible = False
            ' The button is re-enabled whether or not the reset succeeded.
            btnResetDevice.Enabled = True
            Refresh()
        End Try
    End Sub

    Private Sub btnSetOut1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut1.Click
        SetOut(0)
    End Sub


    ''' <summary>
    ''' index runs from 0 to 7. For example, btnSetOut3 passes 2, which sends cbOut3.Checked to
    ''' _varDigOut(2), the VAR_DIGITALOUTPUT_3 variable. An index outside that range adds no
    ''' argument and fails at the array access, which ends in the message box.
    ''' </summary>
    Private Sub SetOut(ByVal index As Integer)
        Try
            Dim args As New ArrayList()

            Label1.Text = "executing command..."
            Label1.Visible = True
            Refresh()
            Select Case index
                Case 0
                    btnSetOut1.Enabled = False
                    args.Add(cbOut1.Checked())
                Case 1
                    btnSetOut2.Enabled = False
                    args.Add(cbOut2.Checked())
                Case 2
                    btnSetOut3.Enabled = False
                    args.Add(cbOut3.Checked())
                Case 3
                    btnSetOut4.Enabled = False
                    args.Add(cbOut4.Checked())
                Case 4
                    btnSetOut5.Enabled = False
                    args.Add(cbOut5.Checked())
                Case 5
                    btnSetOut6.Enabled = False
                    args.Add(cbOut6.Checked())
                Case 6
                    btnSetOut7.Enabled = False
                    args.Add(cbOut7.Checked())
                Case 7
                    btnSetOut8.Enabled = False
                    args.Add(cbOut8.Checked())
            End Select

            ' The write carries one Boolean, the checkbox state, and the wait blocks the UI thread
            ' until the task reports back.
            Dim ar As TaskAsyncResult = _varDigOut(index).Write(args)
            TaskAsyncResult.WaitForComplete(ar)
            If Not ar.Success Then
                Throw ar.Error
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Label1.Visible = False
            Refresh()
            ' Only the button disabled above is re-enabled, whether the write succeeded or failed.
            Select Case index
                Case 0
                    btnSetOut1.Enabled = True
                Case 1
                    btnSetOut2.Enabled = True
                Case 2
                    btnSetOut3.Enabled = True
                Case 3
                    btnSetOut4.Enabled = True
                Case 4
                    btnSetOut5.Enabled = True
                Case 5
                    btnSetOut6.Enabled = True
                Case 6
                    btnSetOut7.Enabled = True
                Case 7
                    btnSetOut8.Enabled = True
            End Select
        End Try
    End Sub

    Private Sub btnSetOut2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut2.Click
        SetOut(1)
    End Sub

    Private Sub btnSetOut3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut3.Click
        SetOut(2)
    End Sub

    Private Sub btnSetOut4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut4.Click
        SetOut(3)
    End Sub

    Private Sub btnSetOut5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut5.Click
        SetOut(4)
    End Sub

    Private Sub btnSetOut6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut6.Click
        SetOut(5)
    End Sub

    Private Sub btnSetOut7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut7.Click
        SetOut(6)
    End Sub

    Private Sub btnSetOut8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetOut8.Click
        SetOut(7)
    End Sub

    ''' <summary>
    ''' Returns "1" for True and "0" for False.
    ''' </summary>
    Private Function Bool2Binary(ByVal b As Boolean) As String
        If b Then Return "1" Else Return "0"
    End Function

    ''' <summary>
    ''' Any nonzero byte counts as True, so 1 and 255 both give True.
    ''' </summary>
    Private Function Binary2Bool(ByVal b As Byte) As Boolean
        If b = 0 Then Return False
        Return True
    End Function

End Class
