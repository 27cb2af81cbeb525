' Creates Firebird connections through the Firebird client, and the SQL builders Firebird uses.
<CLSCompliant(True)>
Public Class DatabaseTypesFactoryFirebird
    Inherits DatabaseTypesFactory

    Public Sub New()
        MyBase.New()
        MyBase.DatabaseType = Symbiotic.DatabaseType.Firebird
    End Sub

    ' The connection is returned open; the caller closes it.
    Public Overrides Function CreateConnection() As DbConnection
        Dim con As FbConnection = New FbConnection(Me.ConnectionString)
        con.Open()
        Return con
    End Function

    Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
        Return New SqlBuilderSqlServer(Me)
    End Function

    Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
        Return New RelationSqlBuilderFirebird(Me)
    End Function
End Class
