''' <summary>
''' Receives the trace messages of the library.
''' </summary>
Public Interface ITracer
    Sub Trace(level As Integer, label As String, data As String)
End Interface
