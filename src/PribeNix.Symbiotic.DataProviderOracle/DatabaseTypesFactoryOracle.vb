' Creates Oracle connections through System.Data.OracleClient, and the Oracle SQL builders.
<CLSCompliant(True)>
Public Class DatabaseTypesFactoryOracle
    Inherits DatabaseTypesFactory

    Public Sub New()
        MyBase.New()
        MyBase.DatabaseType = Symbiotic.DatabaseType.Oracle
    End Sub

    ' The connection is returned open; the caller closes it.
    Public Overrides Function CreateConnection() As DbConnection
        Dim con As OracleConnection = New OracleConnection(Me.ConnectionString)
        con.Open()
        Return con
    End Function

    Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
        Return New SqlBuilderOracle(Me)
    End Function

    Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
        Return New RelationSqlBuilderOracle(Me)
    End Function

    ' Oracle marks parameters with a colon.
    Public Overrides Function ObtainDatabaseParameterCharacter() As String
        Return ":"
    End Function
End Class
