' Simulates a digital variable on the same Interval schedule and random failure draw as the analog
' simulation, but produces output only when the datalogger is supported and enabled. In that case
' each due call queues the sine sample as a one-entry datalogger block and, once per
' DownloadInterval, sets or clears a connection error. Without a datalogger, a due call only
' advances the schedule.
Imports Peldedor.Calcara.Threading.ResourceLocks

Namespace Simulate
    Public Class SimVarDigital
        Inherits SimVar

        Private _varToDriver As Nodes.Vars.Internal.iVarToDriver
        ''' <summary>
        ''' Set 30 minutes in the past, so the first call is due immediately.
        ''' </summary>
        Private _lastDate As Date = Date.Now.AddMinutes(-30)
        Private _lastDown As Date = Date.Now
        Private _lastMemoryLocation As Long = 0
        Private _sampleCount As Integer = 0

        Public Overrides Function SimGenerate() As Boolean
            Try
                If Date.Now < Me._lastDate.AddSeconds(Me.Interval) Then
                    Return True
                End If

                Dim val As Single
                ' Uses the same sine formula as the analog simulation: amplitude 15, rounded to
                ' two decimals, advancing 0.05 radians per sample.
                val = FormatNumber(Math.Sin((Me._sampleCount / 20) + MyBase._phase) * 15, 2)
                Me._sampleCount += 1

                Randomize(Date.Now.Millisecond)
                ' Yields -1, a simulated connection failure, only when Rnd < 0.01; every other
                ' draw is clamped to 0.
                Dim No_RX As Integer = Int((100 * Rnd()) + 1) - 2
                If No_RX > 0 Then No_RX = 0

                If Me.Address.VarConfig.DataloggerSupported AndAlso Me.Datalogger.Enabled Then
                    'ok logger

                    Dim dlBlock As New StruttureDati.Datalogger.DLBlock(Date.Now, val)
                    dlBlock.Enqueue(New StruttureDati.Datalogger.DLEntry(Date.Now, val))
                    Me._varToDriver.EnqueueDataLoggerBlock(dlBlock)
                    ' _lastDown catches up in fixed DownloadInterval steps, so after a long pause
                    ' each later call can refresh the error flag until it is current again.
                    If Date.Now >= Me._lastDown.AddSeconds(Me.Datalogger.DownloadInterval) Then
                        If No_RX < 0 Then 'INVECE DI SETTARE EXCEPTION.... C'e il rischio che si ceri una race condition....
                            Me.Exception = New CALRAVEL.Exceptions.CALRAVELException(CALRAVEL.Exceptions.CALRAVEL_ERR.ERR_DRIVER_CONNECTION)
                        Else
                            Me.Exception = Nothing
                        End If
                        Me._lastDown = Me._lastDown.AddSeconds(Me.Datalogger.DownloadInterval)
                    End If

                End If

                ' Same pacing rule as the analog variable: reset to now when two intervals behind,
                ' otherwise advance by exactly one interval.
                If Date.Now >= Me._lastDate.AddSeconds(Me.Interval * 2) Then
                    Me._lastDate = Date.Now
                Else
                    Me._lastDate = Me._lastDate.AddSeconds(Me.Interval)
                End If

                Return True

            Catch ex As Exception
                ' Any exception is stored on the variable and reported as a False return.
                Me.Exception = New CALRAVEL.Exceptions.CALRAVELException(ex)
                Return False
            End Try
        End Function

        Dim _oLock As New OneManyResourceLock

        Public Sub New(ByVal TheParent As Nodes.Devices.Device, ByVal TheVarAddress As Nodes.Vars.VarAddress)
            MyBase.New(TheParent, TheVarAddress)
            Me._varToDriver = Me
        End Sub
    End Class
End Namespace
