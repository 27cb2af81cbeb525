' Creates DB2 connections through ODBC, and the SQL builders DB2 uses.
<CLSCompliant(True)>
Public Class DatabaseTypesFactoryDB2
    Inherits DatabaseTypesFactory

    Public Sub New()
        MyBase.New()
        MyBase.DatabaseType = Symbiotic.DatabaseType.DB2LUW
    End Sub

    ' The connection is returned open; the caller closes it.
    Public Overrides Function CreateConnection() As DbConnection
        Dim con As OdbcConnection = New OdbcConnection(Me.ConnectionString)
        con.Open()
        Return con
    End Function

    Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
        Return New SqlBuilderSqlServer(Me)
    End Function

    Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
        Return New RelationSqlBuilderDB2(Me)
    End Function
End Class
