' Reads the DB2 system catalog to build table and column definitions for the schema interface. One
' types factory, held in a field, creates every query and loader; SetConnectionString stores the
' connection string on it, so the string should be set before anything is read. ObtainTables lists
' the non-system tables and builds one parameterized column query per table. It runs those queries
' together through the loader's parallel load and attaches each result list to its table by
' position. ObtainColumns reads a single table with one query, and foreign keys always come back
' as an empty list.
Imports PribeNix.Symbiotic

Public Class SchemaFactoryDB2
    Implements ISchemaFactory

    'placed here so we can adjust over time.  As this is an abstract of the database cache table (from Symbiotic Database Module) we need to write code here.
    'we don't want to invest too much time in this here effort, hence minimal design and documentation effort
    'here should be no database specific code outside of here/.

    Private m_DBTypesFactory As IDatabaseTypesFactory = New DatabaseTypesFactoryDB2()

    Public ReadOnly Property DatabaseType As DatabaseType Implements ISchemaFactory.DatabaseType
        Get
            Return DatabaseType.DB2LUW
        End Get
    End Property

    Public Sub SetConnectionString(connectionString As String) Implements ISchemaFactory.SetConnectionString
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    Public Function ObtainTables() As IList(Of ITableDefinition) Implements ISchemaFactory.ObtainTables
        ' Tables whose creator starts with SYS are excluded, so a creator of SYSADM is skipped.
        ' The id is a constant 0 because only the name is used afterwards.
        Dim sql As ISqlQuery = m_DBTypesFactory.CreateSqlQuery("select 0 as id, Name from sysibm.systables where creator not like 'SYS%' order by name", "SchemaFactoryDB2.ObtainTables")
        sql.ShouldPerformValidation = False
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader
        Dim tables As IList(Of TableDefinition) = loader.ObtainItems(Of TableDefinition)(m_DBTypesFactory, sql)
        Dim columnQueries As List(Of ISqlQuery) = New List(Of ISqlQuery)

        ' One column query is built per table, in the same order as tables. An empty table
        ' list builds no queries.
        For i = 0 To tables.Count - 1
            Dim schemaTable As ITableDefinition = tables.Item(i)
            Dim columnsQuery As ISqlQuery = ObtainColumnsSql(schemaTable.Name)
            ' ParallelLoadItems takes no type argument, so this setting is what lets each result
            ' be cast to IList(Of ColumnDefinition) further down.
            columnsQuery.ReturnType = GetType(ColumnDefinition)
            columnQueries.Add(columnsQuery)
        Next
        ' The result list is matched to tables by position, so index i must stay the columns of
        ' tables(i).
        Dim colList As IList(Of System.Collections.IList) = loader.ParallelLoadItems(columnQueries)
        For i = 0 To tables.Count - 1
            Dim schemaTable As TableDefinition = tables.Item(i)
            Dim cols As List(Of IColumnDefinition) = New List(Of IColumnDefinition)
            ' IList(Of T) is not covariant, so the ColumnDefinition list is copied into a new
            ' IColumnDefinition list instead of being assigned directly.
            cols.AddRange(CType(colList.Item(i), IList(Of ColumnDefinition)))
            schemaTable.Columns = cols
        Next
        Dim ret As List(Of ITableDefinition) = New List(Of ITableDefinition)
        ' Copied for the same covariance reason: IList(Of TableDefinition) cannot be returned as
        ' IList(Of ITableDefinition).
        ret.AddRange(tables)
        Return ret
    End Function

    Private Function ObtainColumnsSql(tableName As String) As ISqlQuery
        ' Every flag is returned as DECIMAL 0 or 1. Is_Primary_Key is 1 only when the column is a
        ' key column of the table's type 'P' constraint. Is_Identity is 1 when generated is not
        ' blank. Is_Nullable is 0 only for nulls = 'N', so 'Y' gives 1. Rows are filtered by table
        ' name alone, so the same name in two non-SYS schemas returns the columns of both.
        Dim sql As String = "
select tab.tabname TABLE_NAME, cols.name COLUMN_NAME, cast( cols.length as INT ) data_precision,cast( cols.scale as INT) data_scale, cols.coltype user_type_id,cast( cols.colno as DECIMAL) Column_Id, 
CASE WHEN key.colname is null THEN cast(0 as DECIMAL)
         ELSE cast(1 as DECIMAL)
END AS Is_Primary_Key 
,CASE WHEN length(trim(cols.generated))=0 THEN cast(0 as DECIMAL)
         ELSE cast(1 as DECIMAL)
END AS Is_Identity 
,CASE WHEN trim(cols.nulls) = 'N' THEN cast(0 as DECIMAL)
         ELSE cast(1 as DECIMAL)
END AS Is_Nullable 
from 
syscat.tables tab
inner join Sysibm.syscolumns cols
    on cols.tbname=tab.tabname
    and cols.tbcreator=tab.tabschema
left outer join syscat.tabconst const 
    on const.tabschema = tab.tabschema 
    and const.tabname = tab.tabname and const.type = 'P'  
left outer join syscat.keycoluse key 
    on const.tabschema = key.tabschema 
    and const.tabname = key.tabname
    and const.constname = key.constname
    and key.colname = cols.name
where tab.type = 'T'
    and tab.tabschema not like 'SYS%'
    and tab.tabname= ?"

        Dim query As ISqlQuery = m_DBTypesFactory.CreateSqlQuery(sql, "ObtainColumnsSql")
        query.ShouldPerformValidation = False
        ' The SQL has a single positional ? marker, which this one parameter fills.
        query.CreateAndAddParameter(m_DBTypesFactory, System.Data.DbType.String, "table", tableName)
        Return query
    End Function

    Public Function ObtainColumns(table As ITableDefinition) As IList(Of IColumnDefinition) Implements ISchemaFactory.ObtainColumns
        ' Named markers are bound by the parameters added below; p is referenced twice in the
        ' text. A null precision or scale becomes -1, and Is_Primary_Key is 1 only when the
        ' subquery finds a constraint type equal to p.
        Dim sql As SqlQuerySimple = m_DBTypesFactory.CreateSqlQuery("SELECT v.TABLE_NAME, v.COLUMN_NAME name,decode( v.data_precision,null, -1,v.data_precision) data_precision,decode(v.data_scale,null,-1,v.data_scale) data_scale, v.data_type user_type_id, v.column_id ,Decode((Select DISTINCT cons.constraint_type FROM all_constraints cons, all_cons_columns cols WHERE cols.table_name = v.table_name And cols.column_name = v.column_name AND cons.constraint_type = :p And cons.constraint_name = cols.constraint_name AND cons.owner = cols.owner and cols.position=1 and cons.owner <> :own ) ,:p,1,0) as Is_Primary_Key FROM SYS.ALL_tab_COLUMNS v WHERE v.TABLE_NAME = :tablenm ", "SchemaFactoryOracle.ObtainColumns")
        sql.ShouldPerformValidation = False
        sql.CreateAndAddParameter(m_DBTypesFactory, System.Data.DbType.String, "p", "P")
        sql.CreateAndAddParameter(m_DBTypesFactory, System.Data.DbType.String, "tablenm", table.Name)
        sql.CreateAndAddParameter(m_DBTypesFactory, System.Data.DbType.String, "own", "SYSTEM")
        Dim columns As IList(Of ColumnDefinition) = m_DBTypesFactory.CreateObjectLoader.ObtainItems(Of ColumnDefinition)(m_DBTypesFactory, sql)
        Dim columnList As New List(Of IColumnDefinition)
        columnList.AddRange(columns)
        Return columnList
    End Function

    ''' <summary>
    ''' No foreign keys are read, and a new empty list is returned on every call.
    ''' </summary>
    Public Function ObtainForeignKeys() As IList(Of IForeignKeyDefinition) Implements ISchemaFactory.ObtainForeignKeys
        Return New List(Of IForeignKeyDefinition)
    End Function

    Public Function CreateColumnDefinition() As IColumnDefinition Implements ISchemaFactory.CreateColumnDefinition
        Return New ColumnDefinition
    End Function

    Public Function CreateTableDefinition() As ITableDefinition Implements ISchemaFactory.CreateTableDefinition
        Return New TableDefinition
    End Function

    Public Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory Implements ISchemaFactory.ObtainDatabaseTypesFactory
        ' Returns a fresh factory rather than the field, so this code does not pass on the
        ' connection string given to SetConnectionString.
        Return New DatabaseTypesFactoryDB2
    End Function

    Public ReadOnly Property SupportedDatabaseTypeName As String Implements ISchemaFactory.SupportedDatabaseTypeName
        Get
            ' A display name, separate from the DB2LUW enum value returned by DatabaseType.
            Return "DB2/LUW"
        End Get
    End Property
End Class
