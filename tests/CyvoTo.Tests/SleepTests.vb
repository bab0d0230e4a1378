Imports System.Threading

Public Class SleepTests
    <Fact>
    Public Sub Run_RaisesOnceAfterABurstOfChangesGoesQuiet()
        Dim s As New Sleep
        Dim count As Integer = 0
        ' The handler runs on Run's thread, so the count is raised with Interlocked.
        AddHandler s.ReSleep, Sub(b) If b Then Interlocked.Increment(count)
        Dim t As New Thread(AddressOf s.Run) With {.IsBackground = True}
        t.Start()
        For i = 1 To 5
            s.ConSleep = True
            Thread.Sleep(100)
        Next
        ' While ConSleep keeps being set every 100 ms, no event comes. About 1.5 s after the last
        ' set, exactly one ReSleep(True) has come.
        Assert.Equal(0, count)
        Thread.Sleep(1500)
        Assert.Equal(1, count)
    End Sub
End Class
