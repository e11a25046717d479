' Simulates an analog variable. Each SimGenerate call, paced by Interval, produces the next sample
' of a phase-shifted sine wave. The sample is either enqueued as a datalogger block or set as the
' variable's value. A simulated connection failure is drawn at random on about 1% of calls.
Imports Peldedor.Calcara.Threading.ResourceLocks

Namespace Simulate
    Public Class SimVarAnalog
        Inherits SimVar

        Private _varToDriver As CALRAVEL.Nodes.Vars.Internal.iVarToDriver
        ''' <summary>
        ''' Starts 30 minutes in the past, so the first call generates at once and then resets the
        ''' schedule to now.
        ''' </summary>
        Private _lastDate As Date = Date.Now.AddMinutes(-30)
        Private _lastDown As Date = Date.Now
        Private _sampleCount As Integer = 0

        Public Overrides Function SimGenerate() As Boolean
            Try
                ' Calls that arrive before the next due time do nothing and still report success.
                If Date.Now < Me._lastDate.AddSeconds(Me.Interval) Then
                    Return True
                End If

                Dim val As Single
                ' Sine wave with amplitude 15, rounded to 2 decimals. It repeats about every 126
                ' samples (2π·20). With _sampleCount = 10 and phase 0 the value is sin(0.5)·15 ≈ 7.19.
                val = FormatNumber(Math.Sin((Me._sampleCount / 20) + MyBase._phase) * 15, 2)
                Me._sampleCount += 1

                Randomize(Date.Now.Millisecond)
                ' Rnd is in [0,1), so Int(100·Rnd + 1) runs from 1 to 100 and this value from -1
                ' to 98. After clamping it is -1, a failure, only when Rnd < 0.01, and 0
                ' otherwise.
                Dim No_RX As Integer = Int((100 * Rnd()) + 1) - 2
                If No_RX > 0 Then No_RX = 0

                If Me.Address.VarConfig.DataloggerSupported AndAlso Me.Datalogger.Enabled Then
                    'ok logger

                    Dim dlBlock As New StruttureDati.Datalogger.DLBlock(Date.Now, val)
                    dlBlock.Enqueue(New StruttureDati.Datalogger.DLEntry(Date.Now, val))
                    ' Each sample is queued as its own one-entry block through the driver-side
                    ' interface.
                    Me._varToDriver.EnqueueDataLoggerBlock(dlBlock)
                    ' The error flag is refreshed once per DownloadInterval. _lastDown advances in
                    ' fixed steps, so after a long gap it catches up by one step per call.
                    If Date.Now >= Me._lastDown.AddSeconds(Me.Datalogger.DownloadInterval) Then
                        If No_RX < 0 Then 'INVECE DI SETTARE EXCEPTION.... C'e il rischio che si ceri una race condition....
                            Me.Exception = New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_CONNECTION)
                        Else
                            Me.Exception = Nothing
                        End If
                        Me._lastDown = Me._lastDown.AddSeconds(Me.Datalogger.DownloadInterval)
                    End If

                ElseIf No_RX < 0 Then

                    Me.Exception = New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_CONNECTION)

                Else
                    'no logger ma valore buono
                    Me._varToDriver.SetVarValue(val)
                End If

                ' Falling two or more intervals behind resets the schedule to now; otherwise it
                ' advances by exactly one interval to keep the cadence. With Interval 5 and
                ' _lastDate at t, a call at t+7 sets it to t+5, while a call at t+12 resets it to
                ' the current time.
                If Date.Now >= Me._lastDate.AddSeconds(Me.Interval * 2) Then
                    Me._lastDate = Date.Now
                Else
                    Me._lastDate = Me._lastDate.AddSeconds(Me.Interval)
                End If

                Return True

            Catch ex As Exception
                Me.Exception = New CALRAVEL.Exceptions.CALRAVELException(ex)
                Return False
            End Try
        End Function

        Dim _oLock As New OneManyResourceLock

        Public Sub New(ByVal TheParent As Nodes.Devices.Device, ByVal TheVarAddress As Nodes.Vars.VarAddress)
            MyBase.New(TheParent, TheVarAddress)
            ' _varToDriver refers to this same object, and the value and datalogger paths go
            ' through it.
            Me._varToDriver = Me
        End Sub
    End Class
End Namespace
