' Window for a PT100 datalogger probe that shows the PC clock next to the device clock, and lets
' the user write the PC time and a mean interval to the device. Load switches the VAR_DL_TIME
' variable to change monitoring with interval 1 and saves its old settings, which Destroy puts
' back. A one-second timer refreshes the labels through UpdateUI. The buttons and text box stay
' disabled until the first valid device date arrives. Both writes block until the device task
' completes.
Imports System.Windows.Forms
Imports CALRAVEL
Imports CALRAVEL.Nodes.Devices
Imports CALRAVEL.Nodes
Imports CALRAVEL.Nodes.Vars
Imports Peldedor.Calcara.Threading.Tasks
Imports Peldedor.Calcara.Resources
Imports Peldedor.Galvalia.NetTrace
Imports Smart1Wired.NodesSmart1Wired.DevicesSM1W

Partial Class fSM1WPT100DL
    Inherits CALRAVEL.Nodes.Devices.DeviceWindow

    ''' <summary>
    ''' Set by Destroy; once True, the timer tick disables the controls and the timer instead of
    ''' refreshing.
    ''' </summary>
    Private _unloading As Boolean = False

    Private Delegate Sub d_UpdateUI()

    Private _title As String
    ''' <summary>
    ''' Saved in Load so that Destroy can restore the variable's monitoring mode and interval.
    ''' </summary>
    Private _varDLTimeOldMonitorStatus As VAR_MON
    Private _varDLTimeOldInterval As Double

    Private _varDLTime As Var
    Private _varMeanInterval As Var

    Private _d_UpdateUI As d_UpdateUI
    Private _firstTime As Boolean = True

    Private Sub fSM1WPT100DL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            EnableCtls(False)

            _d_UpdateUI = AddressOf UpdateUI

            _title = "CALRAVEL Driver for Smart1 PT100 Probe"
            Me.Text = _title
            Me.lblHeader.Text = "Smart1 PT100 Probe"

            _varDLTime = _device.Vars.ItemFromID("VAR_DL_TIME")
            _varDLTimeOldMonitorStatus = _varDLTime.VarMon
            _varDLTimeOldInterval = _varDLTime.Interval

            _varDLTime.Interval = 1
            _varDLTime.VarMon = VAR_MON.VM_CHANGED

            _varMeanInterval = _device.Vars.ItemFromID("VAR_MEAN_INTERVAL_SECS")

            Dim res As TaskAsyncResult
            ' The read is not awaited here; UpdateUI copies the value into the text box on every
            ' tick until the first device date arrives.
            res = _varMeanInterval.Read(New ArrayList)

            Me.txtMeanInterval.OnlyNumbers = True

            ' SetUpdating(True) disables the timer through EnableCtls, so the timer must be
            ' started after this call or it would stay stopped.
            SetUpdating(True)

            tmrRead.Interval = 1000
            tmrRead.Start()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub fSM1WPT100DL_FormClosing(ByVal sender As Object, ByRef e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Destroy runs only when CloseReason is something other than UserClosing.
        If (e.CloseReason <> CloseReason.UserClosing) Then
            Destroy()
        End If
    End Sub

    Private Sub Destroy()
        _unloading = True

        EnableCtls(False)

        ' The check covers a Load that failed before the variable lookup.
        If _varDLTime IsNot Nothing Then
            _varDLTime.VarMon = _varDLTimeOldMonitorStatus
            _varDLTime.Interval = _varDLTimeOldInterval
        End If
    End Sub

    Private Sub tmrRead_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRead.Tick
        ' Exceptions are swallowed, so a failed tick shows no message and the timer keeps running.
        Try
            If (_unloading) Then
                EnableCtls(False)
                Exit Sub
            End If

            Peldedor.Calcara.Events.InvocationHelper(Of d_UpdateUI).Invoke(_d_UpdateUI)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateUI()
        Try
            ' While _firstTime is True, the text box follows the mean interval value, so the
            ' pending read from Load can fill it in.
            If _firstTime Then
                txtMeanInterval.Text = _varMeanInterval.Value.ToString
            End If

            lblTimePC.Text = Format(Date.Now, "dd.MM.yyyy HH:mm:ss")

            ' The device time is shown only after a polled value has arrived and parses as a date.
            ' Until then, _firstTime stays True and the controls stay disabled.
            If _varDLTime.PolledValueAcquired AndAlso IsDate(_varDLTime.Value) Then

                lblTimeDevice.Text = Format(_varDLTime.Value, "dd.MM.yyyy HH:mm:ss")
                _firstTime = False
            End If

            If (_firstTime = False) Then
                SetUpdating(False)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SetUpdating(ByVal flag As Boolean)
        ' EnableCtls(True) also re-enables the timer, so refreshing continues after the first
        ' device date.
        EnableCtls(Not flag)

        If flag Then
            Me.Text = _title & " - updating..."
            lblTimeDevice.Text = "updating..."
        Else
            Me.Text = _title
        End If
    End Sub

    Private Sub EnableCtls(ByVal flag As Boolean)
        btnSetDLTime.Enabled = flag
        btnSetMean.Enabled = flag
        txtMeanInterval.Enabled = flag

        tmrRead.Enabled = flag
    End Sub

    Private Sub btnSetDLTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetDLTime.Click
        Try
            Dim args As New ArrayList
            Dim res As TaskAsyncResult

            btnSetDLTime.Enabled = False
            args.Add(Date.Now)
            res = _varDLTime.Write(args)
            ' WaitForComplete blocks the UI thread until the write finishes. Finally re-enables
            ' the button even when the write fails.
            TaskAsyncResult.WaitForComplete(res)

            If Not res.Success Then
                Throw res.Error
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            btnSetDLTime.Enabled = True
        End Try

    End Sub

    Private Sub btnSetMean_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMean.Click
        Try
            Dim args As New ArrayList
            Dim res As TaskAsyncResult

            btnSetMean.Enabled = False
            ' Val reads leading digits and ignores the rest. For example, "12abc" becomes 12 and
            ' "abc" becomes 0, which is then written to the device.
            args.Add(Val(txtMeanInterval.Text))
            res = _varMeanInterval.Write(args)
            TaskAsyncResult.WaitForComplete(res)

            If Not res.Success Then
                Throw res.Error
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Name & " - error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            btnSetMean.Enabled = True
        End Try

    End Sub

End Class
