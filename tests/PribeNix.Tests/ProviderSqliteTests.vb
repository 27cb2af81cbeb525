''' <summary>
''' Runs setup statements and loads SQLite rows into plain objects. ProviderItem is the row type
''' that both provider test classes load, and ExecuteOn runs statements on one connection taken from
''' a provider's types factory. ProviderSqliteTests builds a temporary database file for each test,
''' with one table of varied column types and two rows. It then checks the columns the schema
''' factory reports, and the objects the loader builds from a query.
''' </summary>
Public Class ProviderItem
    Public Property ItemId As Integer
    Public Property ItemName As String
End Class

Public Module ProviderDatabase
    ''' <summary>Runs each statement on a connection of the given provider's factory.</summary>
    Public Sub ExecuteOn(factory As PribeNix.Symbiotic.IDatabaseTypesFactory, ParamArray statements As String())
        ' All the statements share this one connection, which is disposed after the last of them.
        Using connection = factory.CreateConnection()
            For Each statement In statements
                Using command = connection.CreateCommand()
                    command.CommandText = statement
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub
End Module

Public Class ProviderSqliteTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file, which SQLite opens as a new, empty database.
    ''' </summary>
    Private ReadOnly m_File As String = Path.GetTempFileName()
    Private ReadOnly m_Schema As New Symbiotic.DataProviderSqlite.SchemaFactorySqlite

    Public Sub New()
        ' The schema factory and the types factory each need the connection string, so it is set
        ' on both.
        m_Schema.SetConnectionString("Data Source=" & m_File)
        Dim factory = m_Schema.ObtainDatabaseTypesFactory()
        factory.ConnectionString = "Data Source=" & m_File
        ' The declared types cover the mappings asserted below: bigint gives Int64, real and
        ' double give Double, and decimal(10,2) gives Decimal; the second row leaves price null.
        ExecuteOn(factory, "create table provider_item (item_id integer primary key, item_name varchar(40), price decimal, stock bigint, weight real, ratio double, active boolean, added date, rate decimal(10,2))",
                "insert into provider_item (item_id, item_name, price) values (1, 'Ann', 2.5), (2, 'Bob', null)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(m_File)
    End Sub

    <Fact>
    Public Sub SchemaFactoryGivesTablesWithColumnsTypesAndPrimaryKey()
        ' The file is new, so the provider_item table is the only table.
        Dim table = Assert.Single(m_Schema.ObtainTables())

        Assert.Equal("provider_item", table.Name)
        Assert.Equal({"item_id", "item_name", "price", "stock", "weight", "ratio", "active", "added", "rate"}, table.Columns.Select(Function(c) c.ColumnName))
        Assert.Equal({"Int32", "String", "Decimal", "Int64", "Double", "Double", "Boolean", "Date", "Decimal"}, table.Columns.Select(Function(c) c.DataType.ToString()))
        Assert.Equal({True, False, False, False, False, False, False, False, False}, table.Columns.Select(Function(c) c.IsPrimaryKey))
    End Sub

    <Fact>
    Public Sub DatabaseTypesFactoryLoadsObjects()
        Dim factory = m_Schema.ObtainDatabaseTypesFactory()
        factory.ConnectionString = "Data Source=" & m_File
        ' The columns are not aliased; the loader matches item_id and item_name to ItemId and
        ' ItemName directly.
        Dim query = factory.CreateSqlQuery("select item_id, item_name from provider_item order by item_id", "test")

        Dim items = factory.CreateObjectLoader().ObtainItems(Of ProviderItem)(factory, query)

        Assert.Equal({"Ann", "Bob"}, items.Select(Function(i) i.ItemName))
        Assert.Equal(2, items(1).ItemId)
    End Sub

End Class
