' Bounds are loose ratios to the pause: these machines are noisy.
Public Class HiResPerformanceTimerTests

    <Fact>
    Public Sub TimesPausesAndAveragesThem()
        Dim timer As New OrdersClientTS.HiResPerformanceTimer()
        ' No run is counted yet, and the overhead is under a millisecond.
        Assert.InRange(timer.TimerOverhead, 0D, 0.001D)
        Assert.Equal(0, timer.Iterations)

        timer.Start()
        Thread.Sleep(200)
        Assert.True(timer.IsRunning)
        timer.Stop()
        Dim first As Decimal = timer.Elapsed
        ' The measured-to-slept ratio must be within 0.95 to 5; 0.21 s over 0.2 gives 1.05.
        Assert.InRange(first / 0.2D, 0.95D, 5D)
        Assert.Equal(first, timer.AvgElapsed)

        timer.Start()
        Thread.Sleep(100)
        timer.Stop()
        Assert.InRange(timer.Elapsed / 0.1D, 0.95D, 5D)
        Assert.Equal(2, timer.Iterations)
        ' The average covers both runs, so the second Stop was counted as well.
        Assert.Equal((first + timer.Elapsed) / 2, timer.AvgElapsed)

        timer.AvgReset()
        Assert.Equal(0, timer.Iterations)
        Assert.Equal(0D, timer.AvgElapsed)
    End Sub

End Class
