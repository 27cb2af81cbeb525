''' <summary>
''' MySQL relation builder keeping the SQL Server builder's behavior, with the factory's SQL
''' builder.
''' </summary>
<CLSCompliant(True)>
Public Class RelationSqlBuilderMySql
    Inherits RelationSqlBuilderSqlServer

#Region "Constructor(s)"

    Public Sub New(factory As IDatabaseTypesFactory)
        MyBase.New(factory, factory.CreatedSqlBuilder())
    End Sub

#End Region


End Class
