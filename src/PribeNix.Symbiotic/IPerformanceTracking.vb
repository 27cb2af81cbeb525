''' <summary>
''' An object that collects performance items while loading, when tracking is on.
''' </summary>
Public Interface IPerformanceTracking
    ReadOnly Property PerformanceTrackingOn As Boolean
    Sub AddPerformanceItem(item As IPerformanceItem)
End Interface
