Public Class ElapsedTime

  Private Shared ClockFrequency As Double = -1.0
  Private Shared StartCount As Long

  Private Declare Function QueryPerformanceCounter Lib "Kernel32.dll" Alias "QueryPerformanceCounter" (ByRef perfcount As Long) As Boolean
  Private Declare Function QueryPerformanceFrequency Lib "Kernel32.dll" (ByRef freq As Long) As Boolean
  Public Sub New()
    ' Initialize the timer on startup
    ClockFrequency = QueryPerformanceFrequency()
    StartCount = QueryPerformanceCounter()
  End Sub

  Public Shared Function TimerValue() As Double
    ' Return the time value without updating the original start count
    TimerValue = QueryPerformanceCounter() / ClockFrequency
  End Function

  Public Shared Function Seconds() As Double
    ' This function returns the elapsed time since the last call to Seconds or since the
    ' class was initialized.
    Dim lngStopCount As Long
    Dim lngElapsedCount As Long

    lngStopCount = QueryPerformanceCounter()
    lngElapsedCount = lngStopCount - StartCount
    Seconds = lngElapsedCount / ClockFrequency

    'for next call, the stop count of this call becomes the start time of next call
    StartCount = lngStopCount
  End Function

  ''' <summary>
  ''' Kernel32 is not there under Mono; Stopwatch reads the same high-resolution counter.
  ''' </summary>
  Private Shared Function QueryPerformanceCounter() As Long
    Return Stopwatch.GetTimestamp()
  End Function
  Private Shared Function QueryPerformanceFrequency() As Long
    Return Stopwatch.Frequency
  End Function
End Class
