''' <summary>
''' Wraps a Windows Forms timer that calls MetricManager.flushMetrics on each tick, on the UI
''' thread, between StartTimer and StopTimer, at the millisecond interval given to the constructor.
''' </summary>
Public Class TimerHandler
    WithEvents xTimer As Windows.Forms.Timer

    Sub New(ByVal TickValue As Integer)
        xTimer = New Windows.Forms.Timer
        xTimer.Interval = TickValue
    End Sub
    Public Sub StartTimer()
        xTimer.Start()
    End Sub
    Public Sub StopTimer()
        xTimer.Stop()
    End Sub
    Private Sub Timer_Tick() Handles xTimer.Tick
        MetricManager.flushMetrics()
    End Sub
End Class
