Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Common
Imports PribeNix.Symbiotic

' Class that support to select and convert database types.
' Obtaining the equivalent database type is the responsibility of this class.
' All SQL TEXT should be obtained from the SQLBuilder.
<CLSCompliant(True)> _
Public Class DatabaseTypesFactorySqlServer
    Inherits DatabaseTypesFactory


    ' We use MSSQL2008 conventions with the SQLBuilder.
    Public Sub New()
        MyBase.New()
        ' Both assignments follow MyBase.New, so they override whatever the base constructor
        ' sets.
        MyBase.DatabaseType = Symbiotic.DatabaseType.MSSqlServer
        ' SQLServer 2008 uses the DateTime2 structure
        DefaultDateTimeType = DateTimeType.DateTime2
    End Sub


    Public Overrides Function CreateConnection() As System.Data.Common.DbConnection
        Dim con As SqlConnection = New SqlConnection(Me.ConnectionString)
        ' The connection is returned already open; the caller owns it and must close or
        ' dispose it.
        con.Open()
        Return con
    End Function

    Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
        Return New SqlBuilderSqlServer(Me)
    End Function

    Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
        ' Each call builds a fresh SqlBuilder for the relation builder rather than sharing
        ' one.
        Return New RelationSqlBuilderSqlServer(Me, CreatedSqlBuilder())
    End Function

End Class
