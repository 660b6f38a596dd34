''' <summary>
''' Keeps one shared Stopwatch for timing in DEBUG builds: StartChrono resets and restarts it,
''' StopChrono stops it and returns the elapsed milliseconds, and ElapsedTime reads them without
''' stopping.
''' </summary>
Friend Module Chronometer
    Private ReadOnly _Chronos As New Stopwatch

    <Diagnostics.Conditional("DEBUG")>
    Public Sub StartChrono()
        _Chronos.Reset()
        _Chronos.Start()
    End Sub

    <Diagnostics.Conditional("DEBUG")>
    Public Function StopChrono(Optional ByVal mensaje As String = "") As Long
        _Chronos.Stop()
        Return _Chronos.ElapsedMilliseconds
    End Function

    <Diagnostics.Conditional("DEBUG")>
    Public Function ElapsedTime(Optional ByVal mensaje As String = "") As Long
        Return _Chronos.ElapsedMilliseconds
    End Function
End Module
