''' <summary>
''' Tests the MySql schema provider and its types factory on two databases of the test server: the
''' one named in the test connection string, and a second one that holds same-named tables with one
''' extra column and no rows. xUnit makes a new instance for each test, so each test first drops any
''' leftovers through Dispose and then recreates a parent table with two rows and a child table with
''' a foreign key in both databases. Factory gives a types factory bound to a chosen connection
''' string, and OtherDatabase rewrites the test string to name another database or none.
''' </summary>
Public Class ProviderMySqlTests
    Implements IDisposable

    Private ReadOnly m_Schema As New Symbiotic.DataProviderMySql.SchemaFactoryMySql(TestSettings.MySql)
    ''' <summary>The second database tests/servers.sh makes, with a mixed-case name that holds the word database.</summary>
    Private ReadOnly m_Other As String = OtherDatabase("pribenixDatabase")

    Public Sub New()
        ' The create statements have no "if not exists", so tables left by an earlier run are
        ' dropped first.
        Dispose()
        ExecuteOn(Factory(), "create table provider_parent (parent_id int auto_increment primary key, parent_name varchar(40))",
                  "create table provider_child (child_id int primary key, parent_id int, constraint fk_provider_child_parent foreign key (parent_id) references provider_parent (parent_id))",
                  "insert into provider_parent (parent_name) values ('Ann'), ('Bob')")
        ' This copy adds parent_note, so the schema test can tell which database a table list came
        ' from.
        ExecuteOn(Factory(m_Other), "create table provider_parent (parent_id int primary key, parent_name varchar(40), parent_note varchar(40))",
                  "create table provider_child (child_id int primary key, parent_id int, constraint fk_provider_child_parent foreign key (parent_id) references provider_parent (parent_id))")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each connection In {TestSettings.MySql, m_Other}
            ' The child table is dropped before its parent, because the parent is referenced by
            ' the foreign key.
            ExecuteOn(Factory(connection), "drop table if exists provider_child", "drop table if exists provider_parent")
        Next
    End Sub

    Private Function Factory(Optional connection As String = Nothing) As Symbiotic.IDatabaseTypesFactory
        Dim typesFactory = m_Schema.ObtainDatabaseTypesFactory()
        ' With no argument, the factory uses the test database.
        typesFactory.ConnectionString = If(connection, TestSettings.MySql)
        Return typesFactory
    End Function

    ''' <summary>The test connection string naming another database, or none when the name is Nothing.</summary>
    Private Shared Function OtherDatabase(name As String) As String
        ' The builder parses the test string into keys; its key lookup ignores case, so Remove
        ' also finds a "database" key spelled in any case.
        Dim builder As New Common.DbConnectionStringBuilder With {.ConnectionString = TestSettings.MySql}
        builder.Remove("Database")
        ' With Nothing, the string names no database at all.
        If name IsNot Nothing Then builder("Database") = name
        Return builder.ConnectionString
    End Function

    <Fact>
    Public Sub SchemaFactoryGivesTheDatabasesTablesColumnsAndForeignKeys()
        Dim tables = m_Schema.ObtainTables()

        ' Tables from MySql's own system schemas must not appear in the list.
        Assert.DoesNotContain(tables, Function(t) t.Name = "COLUMNS" OrElse t.Name = "user")
        Dim parent = Assert.Single(tables, Function(t) t.Name = "provider_parent")
        Assert.Equal({"parent_id", "parent_name"}, parent.Columns.Select(Function(c) c.ColumnName))
        Assert.Equal({"Int32", "String"}, parent.Columns.Select(Function(c) c.DataType.ToString()))
        Assert.Equal({True, False}, parent.Columns.Select(Function(c) c.IsPrimaryKey))
        ' Only the auto_increment key counts as an identity column.
        Assert.Equal({True, False}, parent.Columns.Select(Function(c) c.IsIdentityColumn))
        Assert.Equal({"parent_id", "parent_name"}, m_Schema.ObtainColumns(parent).Select(Function(c) c.ColumnName))
        Dim key = Assert.Single(m_Schema.ObtainForeignKeys(), Function(k) k.ConstraintName = "fk_provider_child_parent")
        ' The key's ParentTableName is the referencing table, the child, and ReferenceTableName is
        ' the table it points to.
        Assert.Equal("provider_child", key.ParentTableName)
        Assert.Equal("provider_parent", key.ReferenceTableName)

        Dim other = New Symbiotic.DataProviderMySql.SchemaFactoryMySql(m_Other).ObtainTables().Single(Function(t) t.Name = "provider_parent")
        ' The third column shows that this factory read the second database and not the test one.
        Assert.Equal({"parent_id", "parent_name", "parent_note"}, other.Columns.Select(Function(c) c.ColumnName))
        ' With no database named, the tables are still found.
        Assert.Contains(New Symbiotic.DataProviderMySql.SchemaFactoryMySql(OtherDatabase(Nothing)).ObtainTables(), Function(t) t.Name = "provider_child")
    End Sub

    <Fact>
    Public Sub DatabaseTypesFactoryLoadsObjects()
        Dim typesFactory = Factory()
        ' The aliases item_id and item_name are what the loader matches to ProviderItem's ItemId
        ' and ItemName.
        Dim query = typesFactory.CreateSqlQuery("select parent_id item_id, parent_name item_name from provider_parent order by parent_id", "test")

        Dim items = typesFactory.CreateObjectLoader().ObtainItems(Of ProviderItem)(typesFactory, query)

        Assert.Equal({"Ann", "Bob"}, items.Select(Function(i) i.ItemName))
        ' The table was recreated for this test, so auto_increment numbered the two inserted rows
        ' 1 and 2.
        Assert.Equal(2, items(1).ItemId)
    End Sub

End Class
