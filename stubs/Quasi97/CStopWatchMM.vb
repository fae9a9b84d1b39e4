' Stand-in for the tester program's millisecond stopwatch (Quasi97.CStopWatchMM), which is not to
' be had here: it runs from New, Reset restarts it, and both readings give the milliseconds since.
Public Class CStopWatchMM
    Private ReadOnly sw As Stopwatch = Stopwatch.StartNew()

    Public Sub Reset()
        sw.Restart()
    End Sub
    Public Function ElapsedTime() As Double
        Return sw.Elapsed.TotalMilliseconds
    End Function
    Public Function ElapsedMilliseconds() As Double
        Return sw.Elapsed.TotalMilliseconds
    End Function
End Class
