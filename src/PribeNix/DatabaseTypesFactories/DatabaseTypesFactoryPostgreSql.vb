Imports System.Data.Common
Imports Npgsql
Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProvider

Namespace DataProviderPostgreSql

    ''' <summary>
    ''' A factory class for creating PostgreSQL classes.
    ''' </summary>
    <CLSCompliant(True)>
    Public Class DatabaseTypesFactoryPostgreSql
        Inherits DatabaseTypesFactory

        Public Sub New()
            MyBase.New()
            Me.DatabaseType = Global.PribeNix.Symbiotic.DatabaseType.PostgreSql
        End Sub

        ''' <summary>
        ''' The Npgsql connection is opened before it is returned. The caller owns it, and open
        ''' failures are not wrapped.
        ''' </summary>
        Public Overrides Function CreateConnection() As DbConnection
            Dim con As New NpgsqlConnection(Me.ConnectionString)
            con.Open()
            Return con
        End Function

        ''' <summary>
        ''' Statements and relation selects both use PostgreSQL-specific builders, which are given
        ''' this factory.
        ''' </summary>
        Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
            Return New SqlBuilderPostgresSql(Me)
        End Function

        Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
            Return New RelationSqlBuilderPostgreSql(Me)
        End Function

        ''' <summary>
        ''' With this appender, BuildIn writes Booleans as true or false and dates to the
        ''' microsecond.
        ''' </summary>
        Public Overrides Function CreateSqlAppender() As ISqlValueAppender
            Return New SqlValueAppenderPostgreSql()
        End Function

        ''' <summary>
        ''' The mapper is built around this factory, so it works against the PostgreSQL settings.
        ''' </summary>
        Public Overrides Function CreateObjectDatabaseMapper() As IObjectDatabaseMapper
            Return New ObjectDatabaseMapper(Me)
        End Function

    End Class

End Namespace
