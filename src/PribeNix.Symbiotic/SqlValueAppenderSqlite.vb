''' <summary>
''' Writes values as SQLite literals: dates in the text form SQLite stores.
''' </summary>
Public Class SqlValueAppenderSqlite
    Inherits SqlValueAppenderSqlServer

    Protected Overrides Function ObtainDateFormat() As String
        Return "yyyy-MM-dd HH:mm:ss.FFFFFFF"
    End Function

End Class
