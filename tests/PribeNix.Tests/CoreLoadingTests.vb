Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProviderPostgreSql

''' <summary>
''' Values 1 and 2 match the integers in the level column, so Ann, with level 2, loads as High.
''' </summary>
Public Enum CoreLevel
    Low = 1
    High = 2
End Enum

<DatabaseTable("core_item")>
Public Class CoreItem
    <DatabaseColumn("item_id", IsPrimaryKey:=True, IsIdentityColumn:=True)>
    Public Property Id As Integer
    <DatabaseColumn("item_name")>
    Public Property Name As String
    ''' <summary>
    ''' The properties from here on carry no column attribute; the test expects credit_limit,
    ''' active, visits and score to reach them by name, converted from numeric, smallint, integer
    ''' and numeric to Decimal?, Boolean, Long and Double.
    ''' </summary>
    Public Property CreditLimit As Decimal?
    Public Property Active As Boolean
    Public Property Level As CoreLevel
    Public Property Visits As Long
    Public Property Score As Double
End Class

''' <summary>
''' Receives count(*) aliased as total in the parallel load test.
''' </summary>
Public Class CoreCount
    Public Property Total As Integer
End Class

''' <summary>Records what the factory's tracers receive.</summary>
Public Class RecordingPostgreSqlFactory
    Inherits DatabaseTypesFactoryPostgreSql
    Implements ITracer, ISqlTracer

    ''' <summary>
    ''' Both tracer callbacks append here under a lock, since one factory serves every query of a
    ''' parallel load.
    ''' </summary>
    Public ReadOnly Traced As New List(Of String)
    ''' <summary>
    ''' Every connection the factory hands out is kept, so a test can check afterwards that each was
    ''' closed.
    ''' </summary>
    Public ReadOnly Connections As New List(Of Common.DbConnection)

    Public Sub New()
        ConnectionString = TestSettings.PostgreSql
    End Sub

    Public Overrides Function CreateConnection() As Common.DbConnection
        Dim connection = MyBase.CreateConnection()
        SyncLock Connections
            Connections.Add(connection)
        End SyncLock
        Return connection
    End Function

    ''' <summary>
    ''' Returning the factory itself routes all tracer output into Traced.
    ''' </summary>
    Public Overrides Function CreateTracer() As ITracer
        Return Me
    End Function

    Public Overrides Function CreateSqlTracer() As ISqlTracer
        Return Me
    End Function

    ''' <summary>
    ''' The label is dropped: level 501 with data D is stored as 501 D.
    ''' </summary>
    Public Sub Trace(level As Integer, label As String, data As String) Implements ITracer.Trace
        SyncLock Traced
            Traced.Add(level & " " & data)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Stored as label, colon, SQL, e.g. LoadAll: select * from core_item.
    ''' </summary>
    Public Sub TraceSql(label As String, sql As String) Implements ISqlTracer.TraceSql
        SyncLock Traced
            Traced.Add(label & ": " & sql)
        End SyncLock
    End Sub
End Class

Public Class CoreLoadingTests

    ''' <summary>
    ''' Runs once before the first test of the class and recreates core_item with Ann, whose values
    ''' are all set, and Bob, whose credit_limit is null and active is 0.
    ''' </summary>
    Shared Sub New()
        ExecuteOn(New RecordingPostgreSqlFactory, "drop table if exists core_item",
                "create table core_item (item_id integer primary key, item_name varchar(40), credit_limit numeric(10,2), active smallint, level integer, visits integer, score numeric(6,2))",
                "insert into core_item values (1, 'Ann', 12.50, 1, 2, 7, 1.25), (2, 'Bob', null, 0, 1, 3, 2)")
    End Sub

    <Fact>
    Public Sub ObtainItemsMapsAttributeAndNamedColumnsWithConversions()
        Dim factory As New RecordingPostgreSqlFactory
        Dim query = factory.CreateSqlQuery("select * from core_item where item_id >= @first order by item_id", "test")
        query.CreateAndAddParameter(factory, DbType.Int32, "first", 1)

        Dim items = factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query)

        Assert.Equal(2, items.Count)
        Assert.Equal("Ann", items(0).Name)
        Assert.True(items(0).CreditLimit = 12.5D)
        Assert.Null(items(1).CreditLimit)
        Assert.True(items(0).Active)
        Assert.False(items(1).Active)
        Assert.Equal(CoreLevel.High, items(0).Level)
        Assert.Equal(7L, items(0).Visits)
        Assert.Equal(1.25, items(0).Score)
    End Sub

    <Fact>
    Public Sub ValueThatCannotBeSetRaisesColumnLoadExceptionNamingTheColumn()
        Dim factory As New RecordingPostgreSqlFactory
        ' The alias puts the text of item_name into the Long property Visits, so loading must fail
        ' on the visits column.
        Dim query = factory.CreateSqlQuery("select item_name as visits from core_item", "test")
        query.ShouldPerformValidation = False

        Dim ex = Assert.Throws(Of ColumnLoadException)(Sub() factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query))
        Assert.Contains("visits", ex.Message)
    End Sub

    <Fact>
    Public Sub ParallelLoadItemsReturnsOneTypedListPerQueryInOrder()
        Dim factory As New RecordingPostgreSqlFactory
        Dim queries As New List(Of ISqlQuery)
        ' Ids 2, 1, 2 are out of order and repeated, so the result order can only come from the
        ' order of the queries: Bob, Ann, Bob.
        For Each id In {2, 1, 2}
            Dim query = factory.CreateSqlQuery("select * from core_item where item_id = @id", "test")
            query.CreateAndAddParameter(factory, DbType.Int32, "id", id)
            ' ReturnType decides the element type of the list each query yields.
            query.ReturnType = GetType(CoreItem)
            queries.Add(query)
        Next
        Dim countQuery = factory.CreateSqlQuery("select count(*) as total from core_item", "test")
        countQuery.ReturnType = GetType(CoreCount)
        queries.Add(countQuery)

        Dim results = factory.CreateObjectLoader().ParallelLoadItems(queries)

        Assert.Equal({"Bob", "Ann", "Bob"}, results.Take(3).Select(Function(r) CType(r, IList(Of CoreItem))(0).Name))
        Assert.Equal(2, CType(results(3), IList(Of CoreCount))(0).Total)
    End Sub

    <Fact>
    Public Sub QuotedLiteralIsRefusedWhileValidationIsOn()
        Dim factory As New RecordingPostgreSqlFactory
        ' The quoted literal is refused while validation is on; with it off, the same query
        ' returns Ann's single row.
        Dim query = factory.CreateSqlQuery("select * from core_item where item_name = 'Ann'", "test")

        Assert.Throws(Of SqlInjectionValidationException)(Sub() factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query))
        query.ShouldPerformValidation = False
        Assert.Equal(1, factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query).Count)
    End Sub

    <Fact>
    Public Sub EachStatementReachesTheSqlTracerWhileTracingIsOn()
        Dim factory As New RecordingPostgreSqlFactory
        Dim query = factory.CreateSqlQuery("select * from core_item", "LoadAll")
        factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query)
        ' Tracing is off by default, so nothing reaches the SQL tracer yet.
        Assert.Empty(factory.Traced)

        factory.ShouldTraceSql = True
        factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query)
        Assert.Equal({"LoadAll: select * from core_item"}, factory.Traced)
    End Sub

    <Fact>
    Public Sub DatabaseErrorBecomesDatabaseReadException()
        Dim factory As New RecordingPostgreSqlFactory
        Dim query = factory.CreateSqlQuery("select * from core_missing_table", "test")
        Assert.Throws(Of DatabaseReadException)(Sub() factory.CreateObjectLoader().ObtainItems(Of CoreItem)(factory, query))
    End Sub

End Class
