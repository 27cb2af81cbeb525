''' <summary>
''' Receives each SQL statement the library runs while the factory's ShouldTraceSql is set.
''' </summary>
Public Interface ISqlTracer
    Sub TraceSql(label As String, sql As String)
End Interface
