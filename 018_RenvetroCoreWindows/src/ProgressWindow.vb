Public Class ProgressWindow
    Private StopTimerAtValue As Integer

    Public Sub StopTimer()
        Timer.Stop()
    End Sub

    ''' <summary>
    ''' Starts the progress timer.
    ''' </summary>
    ''' <param name="Interval">Set the precision of timer in milli seconds.</param>
    ''' <param name="MaxValue">When the progressbar reaches this value 
    ''' the timer will be stopped.</param>
    ''' <remarks></remarks>
    Public Sub StartTimer(ByVal Interval As Integer, Optional ByVal MaxValue As Integer = 100)
        ' MaxValue must not exceed ProgressBar.Maximum, which is the default 100 here; the bar
        ' stops at Maximum, so a higher MaxValue would never be reached.
        StopTimerAtValue = MaxValue
        Timer.Interval = Interval
        Timer.Start()
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        If ProgressBar.Value < ProgressBar.Maximum Then ProgressBar.Value += 1
        ProgressBar.Refresh()
        ' The check uses >= so the timer still stops if the bar already started at or past
        ' MaxValue.
        If ProgressBar.Value >= StopTimerAtValue Then
            StopTimer()
        End If
    End Sub
End Class
