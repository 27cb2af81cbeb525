''' <summary>
''' One timed step of a load.
''' </summary>
Public Interface IPerformanceItem
    Sub StartClock()
    Sub StopClock()
    Property PerformanceDescription As String
    Property PerformanceId As Long
    ReadOnly Property TimeEnd As Date
    ReadOnly Property TimeStart As Date
    ReadOnly Property TimeSpan As TimeSpan
    ReadOnly Property Span As String
    ReadOnly Property Ticks As Long
End Interface
