' Times a named block of work and writes its start and elapsed seconds to debug output.
Option Strict On
Option Explicit On
Public Class Watch
    Private ReadOnly _StopWatch As Stopwatch
    Private ReadOnly _Name As String
    Sub New(ByVal pName As String)
        _StopWatch = New Stopwatch
        _StopWatch.Start()
        _Name = pName
        Debug.WriteLine($"Starting [{pName}].")
    End Sub

    Public Sub Restart()
        ' Resets the elapsed time to zero and keeps timing.
        _StopWatch.Restart()
        Debug.WriteLine($"Starting [{_Name}].")
    End Sub

    Public Sub [Stop]()
        _StopWatch.Stop()
        Debug.WriteLine($"Stopped [{_Name}] after {_StopWatch.Elapsed.TotalSeconds} seconds.")
    End Sub
End Class
