Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProviderOracle
Imports PribeNix.Symbiotic.DataProviderPostgreSql
Imports PribeNix.Symbiotic.DataProviderSqlServer
Imports PribeNix.Symbiotic.DataProviderSqlite

''' <summary>
''' Shows each rule the builders apply: order_id is an identity and stays out of inserts,
''' row_version is read-only and a row version, so it stays out of inserts and guards update and
''' delete, and date is quoted by each builder in its own way.
''' </summary>
<DatabaseTable("orders")>
Public Class OrderRow
    <DatabaseColumn("order_id", IsPrimaryKey:=True, IsIdentityColumn:=True)>
    Public Property Id As Integer
    <DatabaseColumn("date")>
    Public Property OrderDate As DateTime
    <DatabaseColumn("qty")>
    Public Property Qty As Integer?
    <DatabaseColumn("row_version", IsRowVersion:=True, IsReadOnlyColumn:=True)>
    Public Property RowVersion As DateTime
    <DatabaseColumn("kind")>
    Public Property Kind As CoreLevel
End Class

''' <summary>
''' Read through v_orders but written to orders, and its key names the Oracle sequence order_seq
''' instead of the default derived from the table name.
''' </summary>
<DatabaseReadTable("v_orders")>
<DatabaseTable("orders")>
Public Class OrderView
    <DatabaseColumn("order_id", IsPrimaryKey:=True, IsIdentityColumn:=True, SequenceName:="order_seq")>
    Public Property Id As Integer
    <DatabaseColumn("note")>
    Public Property Note As String
End Class

''' <summary>
''' Has only a write table, so asking for its read table throws.
''' </summary>
<DatabaseWriteTable("order_log")>
Public Class OrderLog
    <DatabaseColumn("log_id", IsIdentityColumn:=True)>
    Public Property Id As Integer
End Class

''' <summary>
''' Has no table attribute at all; on Oracle its sequence name falls back to
''' MissingTableNameAttrinute_sn.
''' </summary>
Public Class LooseColumn
    <DatabaseColumn("loose")>
    Public Property Loose As String
End Class

''' <summary>
''' Has no primary key column, which CreateItemSelect refuses.
''' </summary>
<DatabaseTable("order_notes")>
Public Class OrderNote
    <DatabaseColumn("note")>
    Public Property Note As String
End Class

Public Class ListingNote
    Public Property Text As String
End Class

Public Class OrderTrace
    Public Property Key As Guid
    Public Property View As OrderView
End Class

''' <summary>
''' The third argument True marks Listing and Note as deferred, so only Lines and Tags are relations
''' to load.
''' </summary>
Public Class OrderLines
    <DatabaseRelationOneToMany("lines", "order_id")>
    Public Property Lines As List(Of OrderView)
    <DatabaseRelationOneToOne("listings", "order_id", True)>
    Public Property Listing As ListingNote
    <DatabaseRelationOneToOne("notes", "order_id", True)>
    Public Property Note As OrderView
    <DatabaseRelationTable("order_tags", ParentColumnName:="order_id", ChildColumnName:="tag_id")>
    Public Property Tags As IList(Of OrderLog)
End Class

Public Class CoreMappingTests

    ''' <summary>
    ''' One SQL Server builder shared by the tests that check its text.
    ''' </summary>
    Private Shared ReadOnly SqlServer As New SqlBuilderSqlServer(New DatabaseTypesFactorySqlServer)

    <Fact>
    Public Sub SqlServerBuilderWritesInsertUpdateDelete()
        Dim insert = SqlServer.CreateInsert(GetType(OrderRow))
        Assert.StartsWith(" Insert into orders ", insert)
        Assert.Contains("[date]", insert)
        ' Parameters are named after the property, so column qty takes @Qty.
        Assert.Contains("@Qty", insert)
        Assert.DoesNotContain("order_id", insert)
        Assert.DoesNotContain("row_version", insert)
        Assert.EndsWith(";Select SCOPE_IDENTITY() as id", insert)

        Dim update = SqlServer.CreateUpdate(GetType(OrderRow))
        Assert.StartsWith(" Update orders Set ", update)
        Assert.Contains("[date] = @OrderDate", update)
        ' Update and delete match both the key and the row version as read, passed as
        ' @RowVersion_prev, so a row changed since reading is not touched.
        Assert.DoesNotContain("row_version =  @RowVersion,", update)
        Assert.EndsWith(" where order_id = @Id and row_version = @RowVersion_prev", update)

        Assert.Equal(" Delete from orders where order_id = @Id and row_version = @RowVersion_prev", SqlServer.CreateDelete(GetType(OrderRow)))
    End Sub

    <Fact>
    Public Sub ItemSelectNeedsAPrimaryKey()
        Dim factory As New RecordingPostgreSqlFactory
        ' PostgreSQL uses colon parameters; the key value 5D is passed on unchanged as the single
        ' parameter Id.
        Dim query = New SqlBuilderPostgresSql(factory).CreateItemSelect(factory, GetType(OrderRow), 5D)
        Assert.Contains(" from orders where order_id = :Id", query.Sql)
        Assert.Equal("Id", query.Parameters.Single().ParameterName)
        Assert.Equal(5D, query.Parameters.Single().Value)

        ' OrderNote has no key column to put in the where clause.
        Assert.Throws(Of DatabasePrimaryKeyColumnNotFoundException)(Sub() SqlServer.CreateItemSelect(factory, GetType(OrderNote), 1D))
    End Sub

    <Fact>
    Public Sub OracleBuilderUsesSequencesQuotesAndColonParameters()
        Dim oracle As New SqlBuilderOracle(New DatabaseTypesFactoryOracle)
        Dim insert = oracle.CreateInsert(GetType(OrderRow))
        ' Oracle upper-cases the table name, takes keys from the sequence orders_sn (table name
        ' plus _sn), quotes date in double quotes, prefixes parameters with x and returns the new
        ' key into :ID.
        Assert.StartsWith(" Insert into ORDERS ", insert)
        Assert.Contains("orders_sn.nextval", insert)
        Assert.Contains("""date""", insert)
        Assert.Contains(":xQty", insert)
        Assert.EndsWith(" returning order_id into :ID", insert)

        ' An explicit SequenceName overrides the derived one.
        Assert.Contains("order_seq.nextval", oracle.CreateInsert(GetType(OrderView)))
    End Sub

    <Fact>
    Public Sub PostgreSqlAndSqliteBuildersReturnTheirIdentity()
        Dim postgres = New SqlBuilderPostgresSql(New DatabaseTypesFactoryPostgreSql).CreateInsert(GetType(OrderRow))
        ' PostgreSQL leaves date unquoted and returns the key with returning; SQLite keeps @
        ' parameters and asks for last_insert_rowid afterwards.
        Assert.Contains("date", postgres)
        Assert.DoesNotContain("[date]", postgres)
        Assert.Contains(":Qty", postgres)
        Assert.EndsWith(" returning order_id As id", postgres)

        Dim sqlite = New SqlBuilderSqlite(New DatabaseTypesFactorySqlite).CreateInsert(GetType(OrderRow))
        Assert.Contains("@Qty", sqlite)
        Assert.DoesNotContain("[date]", sqlite)
        Assert.EndsWith(";Select last_insert_rowid() As id", sqlite)
    End Sub

    <Fact>
    Public Sub ReflectorFallsBackThroughTableNames()
        Dim factory As New DatabaseTypesFactoryPostgreSql
        ' Reads prefer DatabaseReadTable and writes prefer DatabaseWriteTable, each falling back
        ' to DatabaseTable; OrderLog has no fallback for reading.
        Assert.Equal("v_orders", ObjectReflector.ObtainReadTableName(factory, New OrderView))
        Assert.Equal("orders", ObjectReflector.ObtainWriteTableName(factory, New OrderView))
        Assert.Equal("order_log", ObjectReflector.ObtainWriteTableName(factory, New OrderLog))
        Assert.Throws(Of DatabaseTableAttributeNotFoundException)(Sub() ObjectReflector.ObtainReadTableName(factory, New OrderLog))
    End Sub

    <Fact>
    Public Sub ReflectorFindsKeysIdentityAndOracleSequenceNames()
        Dim columns = ObjectReflector.ObtainColumns(New DatabaseTypesFactoryOracle, New OrderRow)
        Assert.Equal("order_id", ObjectReflector.ObtainPrimaryKeyColumns(columns).Single().DatabaseColumnName)
        Assert.Equal("Id", ObjectReflector.ObtainIdentityColumn(columns).MappedPropertyName)
        ' On Oracle every column of OrderRow, not only the key, carries the derived sequence name;
        ' SQL Server gives none.
        Assert.All(columns, Sub(c) Assert.Equal("orders_sn", c.SequenceName))

        Assert.Equal("order_seq", ObjectReflector.ObtainColumns(New DatabaseTypesFactoryOracle, New OrderView).Single(Function(c) c.IsPrimaryKey).SequenceName)
        Assert.Equal("MissingTableNameAttrinute_sn", ObjectReflector.ObtainColumns(New DatabaseTypesFactoryOracle, New LooseColumn).Single().SequenceName)
        Assert.Null(ObjectReflector.ObtainColumns(New DatabaseTypesFactorySqlServer, New OrderRow).First().SequenceName)
    End Sub

    <Fact>
    Public Sub ReflectorReadsRelationsFromAttributes()
        ' Keyed by property name, which is unique per class.
        Dim relations = ObjectReflector.ObtainRelations(New OrderLines).ToDictionary(Function(r) r.ParentsChildPropertyName)
        Assert.Equal(RelationshipType.OneToMany, relations("Lines").RelationshipType)
        Assert.True(relations("Lines").IsMany)
        Assert.Equal(GetType(OrderView), relations("Lines").ChildType)
        Assert.Equal("order_id", relations("Lines").ParentColumnName)
        Assert.False(relations("Note").IsMany)
        Assert.True(relations("Note").DeferredLoad)
        Assert.Equal(RelationshipType.RelationTable, relations("Tags").RelationshipType)
        Assert.Equal("tag_id", relations("Tags").ChildColumnName)
        Assert.Equal(GetType(ListingNote), relations("Listing").ChildType)
        Assert.False(relations("Listing").IsMany)

        Assert.Equal({"Lines", "Tags"}, ObjectReflector.ObtainRelationsToLoad(New OrderLines).Select(Function(r) r.ParentsChildPropertyName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub PropertyTypesMapToTheDatabaseTypesOfEachFactory()
        ' Columns come from the SQL Server factory but are mapped by both factories below:
        ' DateTime is DateTime2 on SQL Server and DateTime on PostgreSQL, Integer? unwraps to
        ' Int32, and the enum CoreLevel maps to Decimal.
        Dim columns = ObjectReflector.ObtainColumns(New DatabaseTypesFactorySqlServer, New OrderRow).ToDictionary(Function(c) c.MappedPropertyName)
        Dim sqlServer As New DatabaseTypesFactorySqlServer
        Assert.Equal(DbType.DateTime2, sqlServer.PropertyTypeToDatabaseType(columns("OrderDate")))
        Assert.Equal(DbType.Int32, sqlServer.PropertyTypeToDatabaseType(columns("Qty")))
        Assert.Equal(DbType.Decimal, sqlServer.PropertyTypeToDatabaseType(columns("Kind")))
        Assert.Equal(DbType.DateTime, New DatabaseTypesFactoryPostgreSql().PropertyTypeToDatabaseType(columns("OrderDate")))
    End Sub

    <Fact>
    Public Sub EditHelperRecordsAndCancelsChanges()
        Dim row As New OrderRow With {.Qty = 1}
        Dim edit As New EditHelper(New DatabaseTypesFactorySqlServer, row)
        ' EditBegin snapshots the row and EditEnd compares: one change per mapped column, five for
        ' OrderRow, even though only Qty moved from 1 to 5.
        edit.EditBegin()
        row.Qty = 5
        edit.EditEnd()
        Assert.Equal(1, edit.ObtainChange("Qty").OldValue)
        Assert.Equal(5, edit.ObtainChange("Qty").NewValue)
        Assert.Equal(5, edit.ObtainChanges().Count)

        ' Cancel puts the snapshot back, so Qty returns to 1.
        edit.EditCancel()
        Assert.Equal(1, row.Qty)

        edit.EditBegin()
        row.Qty = 2
        ' A second EditBegin inside an open edit keeps the first snapshot: after 2, 3 and a
        ' cancel, Qty is back at 1 and its old value is still 1, not 2.
        edit.EditBegin()
        row.Qty = 3
        edit.EditEnd()
        edit.EditCancel()
        edit.EditEnd()
        Assert.Equal(1, row.Qty)
        Assert.Equal(1, edit.ObtainChange("Qty").OldValue)
    End Sub

    <Fact>
    Public Sub PropertyComparerFindsDifferencesInObjectsAndLists()
        Dim comparer As New PropertyComparer
        Dim first As New OrderView With {.Id = 1, .Note = "a"}
        ' Only Note differs; Value1 and Value2 come from the first and second argument.
        Dim differences = comparer.Compare(first, New OrderView With {.Id = 1, .Note = "b"})
        Assert.Equal("Note", differences.Single().PropertyName)
        Assert.Equal("b", differences.Single().Value2)

        Assert.Equal("Key", comparer.Compare(New OrderTrace With {.Key = Guid.NewGuid()}, New OrderTrace With {.Key = Guid.NewGuid()}).Single().PropertyName)
        ' With True and a root name, the missing View on the right gives one difference at View,
        ' whose Value1 is the very instance first.
        Dim nested = comparer.Compare(New OrderTrace With {.View = first}, New OrderTrace, True, "Root").Single()
        Assert.Equal("View", nested.PropertyName)
        Assert.Same(first, nested.Value1)

        ' The shared 1 yields nothing; Value2 holds the second list's 3 and 4.
        Dim lists = comparer.CompareLists(New List(Of Integer) From {1, 2}, New List(Of Integer) From {1, 3, 4}, "Lines")
        Assert.Equal({3, 4}, lists.Select(Function(d) d.Value2).Cast(Of Integer))
    End Sub

End Class
