Imports System.Text

''' <summary>
''' Writes values as PostgreSQL literals: Booleans as true or false, dates to the microsecond.
''' </summary>
Public Class SqlValueAppenderPostgreSql
    Inherits SqlValueAppenderSqlServer

    Protected Overrides Sub AppendBoolean(value As Boolean, builder As StringBuilder)
        builder.Append(If(value, "true", "false"))
    End Sub

    Protected Overrides Function ObtainDateFormat() As String
        Return "yyyy-MM-dd HH:mm:ss.ffffff"
    End Function

End Class
