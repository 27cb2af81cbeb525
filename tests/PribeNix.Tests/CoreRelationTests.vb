Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProviderOracle
Imports PribeNix.Symbiotic.DataProviderSqlServer

''' <summary>
''' Child of a customer through rel_order.customer_id, a column this class does not map.
''' </summary>
<DatabaseTable("rel_order")>
Public Class RelOrder
    <DatabaseColumn("order_id", IsPrimaryKey:=True)>
    Public Property Id As Integer
    <DatabaseColumn("total")>
    Public Property Total As Decimal
End Class

<DatabaseTable("rel_profile")>
Public Class RelProfile
    <DatabaseColumn("profile_id", IsPrimaryKey:=True)>
    Public Property Id As Integer
    <DatabaseColumn("nickname")>
    Public Property Nickname As String
End Class

<DatabaseTable("rel_tag")>
Public Class RelTag
    <DatabaseColumn("tag_id", IsPrimaryKey:=True)>
    Public Property Id As Integer
    <DatabaseColumn("label")>
    Public Property Label As String
End Class

''' <summary>
''' note_id is serial in the table, so the database supplies it on insert and the tracked insert
''' returns it.
''' </summary>
<DatabaseTable("rel_note")>
Public Class RelNote
    Implements IChangeTrackingSupport
    <DatabaseColumn("note_id", IsPrimaryKey:=True, IsIdentityColumn:=True)>
    Public Property Id As Integer
    <DatabaseColumn("body")>
    Public Property Body As String
End Class

''' <summary>
''' Loaded with its four relations; as IPerformanceTracking it collects one performance item per
''' attached child.
''' </summary>
<DatabaseTable("rel_customer")>
Public Class RelCustomer
    Implements IPerformanceTracking, IChangeTrackingSupport

    <DatabaseColumn("customer_id", IsPrimaryKey:=True, IsIdentityColumn:=True)>
    Public Property Id As Integer
    <DatabaseColumn("name")>
    Public Property Name As String
    ''' <summary>
    ''' Orders starts as an empty list, so a customer without orders keeps it empty; Tags has no
    ''' initializer and stays Nothing when no tags match.
    ''' </summary>
    <DatabaseRelationOneToMany("rel_order", "customer_id")>
    Public Property Orders As New List(Of RelOrder)
    <DatabaseRelationOneToOne("rel_profile", "customer_id")>
    Public Property Profile As RelProfile
    <DatabaseRelationTable("rel_customer_tag")>
    Public Property Tags As List(Of RelTag)
    ''' <summary>
    ''' The fourth argument True defers this relation, so it is left Nothing on load.
    ''' </summary>
    <DatabaseRelationOneToMany("rel_order", "customer_id", Nothing, True)>
    Public Property DeferredOrders As List(Of RelOrder)

    Public ReadOnly Property PerformanceItems As New List(Of IPerformanceItem)
    Public ReadOnly Property PerformanceTrackingOn As Boolean Implements IPerformanceTracking.PerformanceTrackingOn
        Get
            Return True
        End Get
    End Property
    Public Sub AddPerformanceItem(item As IPerformanceItem) Implements IPerformanceTracking.AddPerformanceItem
        PerformanceItems.Add(item)
    End Sub
End Class

<DatabaseTable("rel_customer")>
Public Class RelOrphanCustomer
    <DatabaseColumn("customer_id", IsPrimaryKey:=True)>
    Public Property Id As Integer
    ''' <summary>
    ''' The relation SQL gives every order the parent id 99, which no customer has, so loading must
    ''' refuse the children.
    ''' </summary>
    <DatabaseRelationOneToMany("rel_order", "customer_id", RelationSql:="select order_id, total, 99 as RelationParentId from rel_order")>
    Public Property Orders As List(Of RelOrder)
End Class

Public Class CoreRelationTests

    Shared Sub New()
        ' Customer 1 has orders 10 and 11, profile annie and tags new and vip; customer 2 has
        ' order 12 and profile bobby; customer 3 has only tag vip. rel_order.customer_id is bigint
        ' while the key property is Integer, and the tests still expect the children to match.
        ExecuteOn(New RecordingPostgreSqlFactory, "drop table if exists rel_customer_tag, rel_tag, rel_profile, rel_order, rel_customer, rel_note",
                "create table rel_note (note_id serial primary key, body varchar(20))",
                "create table rel_customer (customer_id integer primary key, name varchar(20))",
                "create table rel_order (order_id integer primary key, customer_id bigint, total numeric(8,2))",
                "create table rel_profile (profile_id integer primary key, customer_id integer, nickname varchar(20))",
                "create table rel_tag (tag_id integer primary key, label varchar(20))",
                "create table rel_customer_tag (customer_id integer, tag_id integer)",
                "insert into rel_customer values (1, 'Ann'), (2, 'Bob'), (3, 'Cy')",
                "insert into rel_order values (10, 1, 5), (11, 1, 6), (12, 2, 7)",
                "insert into rel_profile values (20, 2, 'bobby'), (21, 1, 'annie')",
                "insert into rel_tag values (30, 'new'), (31, 'vip')",
                "insert into rel_customer_tag values (1, 30), (1, 31), (3, 31)")
    End Sub

    ''' <summary>
    ''' Loads all three customers in key order, so indexes 0, 1 and 2 are Ann, Bob and Cy.
    ''' </summary>
    Private Shared Function LoadCustomers(Of T)(factory As IDatabaseTypesFactory) As IList(Of T)
        Dim query = factory.CreateSqlQuery("select * from rel_customer order by customer_id", "customers")
        Return factory.CreateObjectLoader().ObtainItems(Of T)(factory, query)
    End Function

    <Fact>
    Public Sub ParentsLoadWithTheirChildren()
        Dim factory As New RecordingPostgreSqlFactory With {.ShouldTraceSql = True}
        Dim customers = LoadCustomers(Of RelCustomer)(factory)

        Assert.Equal({10, 11}, customers(0).Orders.Select(Function(o) o.Id).OrderBy(Function(i) i))
        Assert.Equal(7D, customers(1).Orders.Single().Total)
        Assert.Empty(customers(2).Orders)
        Assert.Equal("bobby", customers(1).Profile.Nickname)
        Assert.Equal("annie", customers(0).Profile.Nickname)
        Assert.Null(customers(2).Profile)
        Assert.Equal({"new", "vip"}, customers(0).Tags.Select(Function(t) t.Label).OrderBy(Function(l) l))
        Assert.Equal("vip", customers(2).Tags.Single().Label)
        Assert.Null(customers(1).Tags)
        Assert.Null(customers(0).DeferredOrders)
        ' One ProcessRelationSql statement per loaded relation (orders, profile, tags), not per
        ' parent; the deferred relation adds none.
        Assert.Equal(3, factory.Traced.Where(Function(t) t.StartsWith("ProcessRelationSql")).Count())
    End Sub

    <Fact>
    Public Sub EachAttachedChildGetsAStoppedPerformanceItem()
        Dim customers = LoadCustomers(Of RelCustomer)(New RecordingPostgreSqlFactory)
        ' Ann gets 2 orders, 1 profile and 2 tags, so 5 items; Bob gets 1 order and 1 profile, so
        ' 2; each item has an end time.
        Assert.Equal(5, customers(0).PerformanceItems.Count)
        Assert.Equal(2, customers(1).PerformanceItems.Count)
        Assert.All(customers.SelectMany(Function(c) c.PerformanceItems), Sub(p) Assert.NotEqual(Date.MinValue, p.TimeEnd))
    End Sub

    <Fact>
    Public Sub ChildWithoutItsParentIsRefused()
        Dim factory As New RecordingPostgreSqlFactory
        Assert.Throws(Of DatabaseParentChildRelationException)(Sub() LoadCustomers(Of RelOrphanCustomer)(factory))
        ' Even after the throw, every connection the factory created is closed.
        Assert.All(factory.Connections, Sub(c) Assert.Equal(ConnectionState.Closed, c.State))
    End Sub

    <Fact>
    Public Sub OracleInListSplitsPast200Keys()
        Dim factory As New DatabaseTypesFactoryOracle
        Dim parents As New List(Of Object)(Enumerable.Range(1, 450).Select(Function(i) New RelOrder With {.Id = i}))
        Dim key = ObjectReflector.ObtainPrimaryKeyColumns(factory, parents(0)).Single()
        Dim sql = factory.CreateRelationSQLBuilder().BuildIn(parents, key)
        ' The 450 keys split into three in lists, 1 to 201, then from 202 on, so there are two
        ' joins; 201 keys fit in one list with no or.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(sql, " \) or order_id in \(").Count)
        ' Line breaks are removed so the check does not depend on where the builder wraps.
        Assert.Contains("201 ) or order_id in (202, 203", sql.Replace(Environment.NewLine, ""))
        Assert.DoesNotContain(" or ", factory.CreateRelationSQLBuilder().BuildIn(parents.Take(201).ToList(), key))
    End Sub

    <Fact>
    Public Sub OracleAndDB2ParametersFindAMissingPropertyInfo()
        Dim factory As New DatabaseTypesFactorySqlServer
        For Each builder As RelationSqlBuilderSqlServer In {New RelationSqlBuilderOracle(factory), New RelationSqlBuilderDB2(factory)}
            Dim column = ObjectReflector.ObtainPrimaryKeyColumns(factory, New RelOrder).Single()
            ' Clearing PropertyInfo makes CreateParameter find the Id property on its own; it must
            ' still read 7.
            column.PropertyInfo = Nothing
            ' CreateParameter is a non-public instance method, so it is reached through
            ' reflection.
            Dim create = builder.GetType().GetMethod("CreateParameter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim parameter As Common.DbParameter = create.Invoke(builder, {factory, New SqlClient.SqlCommand(), column, New RelOrder With {.Id = 7}, ""})
            Assert.Equal(7, parameter.Value)
        Next
    End Sub

    <Fact>
    Public Sub AppendersWriteEachDatabasesLiterals()
        ' Each appender quotes strings with doubled apostrophes, writes True as 1 or true, formats
        ' the date its own way, writes 2.5 with a dot and writes Nothing as NULL.
        Dim values As Object() = {"O'Brien", True, New DateTime(2024, 5, 6, 7, 8, 9), 2.5D, Nothing}
        Dim write = Function(appender As ISqlValueAppender) String.Join(" ", values.Select(Function(v)
                                                                                                Dim sb As New Text.StringBuilder
                                                                                                appender.AppendValue(v, sb)
                                                                                                Return sb.ToString
                                                                                            End Function))
        Assert.Equal("'O''Brien' 1 '2024-05-06T07:08:09.000' 2.5 NULL", write(New SqlValueAppenderSqlServer))
        Assert.Equal("'O''Brien' true '2024-05-06 07:08:09.000000' 2.5 NULL", write(New SqlValueAppenderPostgreSql))
        Assert.Equal("'O''Brien' 1 '2024-05-06 07:08:09' 2.5 NULL", write(New SqlValueAppenderSqlite))
    End Sub

    <Fact>
    Public Sub InsertForAChangeTrackingAdapterMapsItsValue()
        Dim sqlServer As New DatabaseTypesFactorySqlServer
        Dim insert = New SqlBuilderSqlServer(sqlServer).CreateInsertTrack(New ChangeTrackingAdapter(sqlServer, New RelCustomer))
        ' The SQL Server tracked insert names only the name column; the identity key, relations
        ' and performance members are left out.
        Assert.Equal(" Insert into rel_customer  ( name )  values  ( @Name ) ;Select SCOPE_IDENTITY() as id", insert)

        Dim oracle As New DatabaseTypesFactoryOracle
        Dim oracleInsert = New SqlBuilderOracle(oracle).CreateInsertTrack(New OracleChangeTrackingAdapter(oracle, New RelCustomer))
        ' The Oracle adapter sends the key as :xId instead of pulling it from the sequence, which
        ' the plain insert still uses.
        Assert.Contains(":xId", oracleInsert)
        Assert.DoesNotContain("nextval", oracleInsert)
        Assert.Contains("nextval", New SqlBuilderOracle(oracle).CreateInsert(GetType(RelCustomer)))

        Dim postgreSql As New RecordingPostgreSqlFactory
        Dim connection = postgreSql.CreateConnection()
        Dim command = postgreSql.CreateCommand(connection)
        ' A real round trip: the tracked insert runs with a hand-made Body parameter,
        ' ExecuteScalar returns the serial note_id, and a fresh query reads the row back by that
        ' id.
        command.CommandText = postgreSql.CreatedSqlBuilder().CreateInsertTrack(New ChangeTrackingAdapter(postgreSql, New RelNote))
        Dim body = postgreSql.CreateParameter(command, "Body", DbType.String)
        body.Value = "tracked"
        command.Parameters.Add(body)
        Dim id = command.ExecuteScalar()
        connection.Close()
        Dim query = postgreSql.CreateSqlQuery("select * from rel_note where note_id = @id", "note")
        query.CreateAndAddParameter(postgreSql, DbType.Int32, "id", id)
        Assert.Equal("tracked", postgreSql.CreateObjectLoader().ObtainItems(Of RelNote)(postgreSql, query).Single().Body)
    End Sub

    <Fact>
    Public Sub OracleAdapterTakesItsColumnsFromTheFactorysMapper()
        Dim oracle As New DatabaseTypesFactoryOracle
        Dim columns = New OracleChangeTrackingAdapter(oracle, New RelCustomer).ObtainColumns()
        ' Only the two DatabaseColumn properties become columns, each with the sequence
        ' rel_customer_sn derived from the table name.
        Assert.Equal({"customer_id", "name"}, columns.Select(Function(c) c.DatabaseColumnName).OrderBy(Function(n) n))
        Assert.All(columns, Sub(c) Assert.Equal("rel_customer_sn", c.SequenceName))
    End Sub

End Class
