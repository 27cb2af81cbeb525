Imports System.Data.Common
Imports MySqlConnector
Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProvider

Namespace DataProviderMySql

    ''' <summary>
    ''' Creates MySQL connections through MySqlConnector, and the SQL builders MySQL uses.
    ''' </summary>
    <CLSCompliant(True)>
    Public Class DatabaseTypesFactoryMySql
        Inherits DatabaseTypesFactory

        Public Sub New()
            MyBase.New()
            Me.DatabaseType = Global.PribeNix.Symbiotic.DatabaseType.MySql
        End Sub

        ''' <summary>
        ''' The connection comes back already open, and the caller must dispose it. Open failures
        ''' reach the caller unwrapped.
        ''' </summary>
        Public Overrides Function CreateConnection() As DbConnection
            Dim con As New MySqlConnection(Me.ConnectionString)
            con.Open()
            Return con
        End Function

        ''' <summary>
        ''' MySQL statements are built with the SQL Server builder, while relation selects get a
        ''' MySQL-specific builder.
        ''' </summary>
        Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
            Return New SqlBuilderSqlServer(Me)
        End Function

        Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
            Return New RelationSqlBuilderMySql(Me)
        End Function

    End Class

End Namespace
