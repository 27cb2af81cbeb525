Imports System.Data.Common
Imports System.Data.OracleClient
Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProvider

Namespace DataProviderOracle

    ''' <summary>
    ''' Creates Oracle connections through System.Data.OracleClient, and the Oracle SQL builders.
    ''' </summary>
    <CLSCompliant(True)>
    Public Class DatabaseTypesFactoryOracle
        Inherits DatabaseTypesFactory

        Public Sub New()
            MyBase.New()
            Me.DatabaseType = Global.PribeNix.Symbiotic.DatabaseType.Oracle
        End Sub

        ''' <summary>
        ''' The connection comes back already open, and the caller owns it and must dispose it. Open
        ''' failures propagate as the OracleClient exception itself.
        ''' </summary>
        Public Overrides Function CreateConnection() As DbConnection
            Dim con As New OracleConnection(Me.ConnectionString)
            con.Open()
            Return con
        End Function

        ''' <summary>
        ''' Statements and relation selects both use Oracle-specific builders, which are given this
        ''' factory so they can reach its parameter character.
        ''' </summary>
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

End Namespace
