' Creates MySQL connections through MySqlConnector, and the SQL builders MySQL uses.
<CLSCompliant(True)>
Public Class DatabaseTypesFactoryMySql
    Inherits DatabaseTypesFactory

    Public Sub New()
        MyBase.New()
        MyBase.DatabaseType = Symbiotic.DatabaseType.MySql
    End Sub

    ' The connection is returned open; the caller closes it.
    Public Overrides Function CreateConnection() As DbConnection
        Dim con As MySqlConnection = New MySqlConnection(Me.ConnectionString)
        con.Open()
        Return con
    End Function

    Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
        Return New SqlBuilderSqlServer(Me)
    End Function

    Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
        Return New RelationSqlBuilderMySql(Me)
    End Function
End Class
