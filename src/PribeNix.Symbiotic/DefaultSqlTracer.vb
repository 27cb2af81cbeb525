''' <summary>
''' Implements ISqlTracer by forwarding each label and SQL string to the shared
''' TraceSqlEventSource.Log instance.
''' </summary>
Public Class DefaultSqlTracer
    Implements ISqlTracer

#Region " constructor "

    Public Sub New()

    End Sub

#End Region

#Region " trace sql "

    Public Sub TraceSql(ByVal label As String, ByVal sql As String) Implements ISqlTracer.TraceSql

        TraceSqlEventSource.Log.Trace(label, sql)

    End Sub

#End Region

End Class
