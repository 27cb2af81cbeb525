' Reads a Firebird database's user tables and their columns from the system catalog and returns
' them as table definitions. ObtainTables loads the table names with one query. It then builds one
' column query per table through ObtainColumnsSql and runs them together through the object
' loader, pairing each result with its table by index. All queries go through the factory held in
' m_DBTypesFactory, whose connection string must be set beforehand.
Imports System.Data
Imports System.Collections.Generic
Imports System.Collections


Public Class SchemaFactoryFirebird
    Implements ISchemaFactory

    Private m_DBTypesFactory As IDatabaseTypesFactory

    Public Sub New(ByVal connectionString As String)
        m_DBTypesFactory = New DatabaseTypesFactoryFirebird()
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' This leaves the connection string unset, so SetConnectionString must be called before
    ''' ObtainTables.
    ''' </summary>
    Public Sub New()
        m_DBTypesFactory = New DatabaseTypesFactoryFirebird()
    End Sub

    Public Sub SetConnectionString(ByVal connectionString As String) Implements ISchemaFactory.SetConnectionString
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    Public Function ObtainTables() As IList(Of ITableDefinition) Implements ISchemaFactory.ObtainTables
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Create SQL To ObtainTables
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim query As ISqlQuery = m_DBTypesFactory.CreateSqlQuery("SELECT a.RDB$RELATION_NAME name FROM RDB$RELATIONS a WHERE RDB$SYSTEM_FLAG = 0 AND RDB$RELATION_TYPE = 0", "SchemaFactoryFirebird.ObtainTables")
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader()
        Dim tables As IList(Of TableDefinition) = loader.ObtainItems(Of TableDefinition)(m_DBTypesFactory, query)

        Dim sqlQueryList As IList(Of ISqlQuery) = New List(Of ISqlQuery)()
        For i As Integer = 0 To tables.Count - 1
            Dim table As ITableDefinition = tables(i)
            Dim columnsQuery As ISqlQuery = ObtainColumnsSql(table.Name)
            ' ParallelLoadItems takes untyped queries and returns plain lists, so this tells it
            ' which object to build; the cast in the loop below depends on it.
            columnsQuery.ReturnType = GetType(ColumnDefinition)
            sqlQueryList.Add(columnsQuery)
        Next

        Dim resultList As IList(Of IList) = loader.ParallelLoadItems(sqlQueryList)

        ' Result i is paired with tables(i), relying on the loader keeping query order; with three
        ' tables, resultList(2) holds the columns of tables(2).
        For i As Integer = 0 To tables.Count - 1
            Dim table As TableDefinition = tables(i)
            Dim listOfColumns As List(Of IColumnDefinition) = New List(Of IColumnDefinition)
            listOfColumns.AddRange(CType(resultList(i), IList(Of ColumnDefinition)))
            table.Columns = listOfColumns
        Next

        ' Copying is needed because IList(Of TableDefinition) cannot be returned as IList(Of
        ' ITableDefinition).
        Dim returnList As List(Of ITableDefinition) = New List(Of ITableDefinition)()
        returnList.AddRange(tables)
        Return returnList
    End Function

    Public Function ObtainColumns(ByVal table As ITableDefinition) As IList(Of IColumnDefinition) Implements ISchemaFactory.ObtainColumns
        Return Nothing
    End Function

    Private Function ObtainColumnsSql(ByVal tableName As String) As ISqlQuery
        ' Each decode turns a catalog value into a 0/1 flag or a type name, and any field type not
        ' listed becomes string. A column counts as a primary key only when it is a segment of an
        ' index whose name contains PRIMARY.
        Dim sql As String = "
select
    rf.rdb$relation_name as table_name
    ,rf.rdb$field_name as column_name
    ,decode(rf.rdb$identity_type,'1',1,0) Is_Identity
    ,decode(sg.rdb$field_name, rf.rdb$field_name, 1,0) Is_PrimaryKey
    ,decode(rf.rdb$null_flag,'1',0,1) Is_Nullable
    ,COALESCE(RDB$FIELD_LENGTH,0) data_precision
    ,RDB$FIELD_SCALE data_scale
    ,decode(RDB$FIELD_TYPE, 7, 'smallint', 8, 'integer', 10, 'float', 12, 'date', 13, 'time', 14,'char',16,'bigint',27,'double precision',35,'timestamp',37,'varchar',261,'blob','string') datatype
from
rdb$relation_fields rf
    inner join RDB$FIELDS f on f.RDB$FIELD_NAME = rf.RDB$FIELD_SOURCE
    left join rdb$indices ix on  rf.RDB$RELATION_NAME = ix.rdb$relation_name and ix.RDB$INDEX_NAME like '%PRIMARY%'
    left join rdb$index_segments sg on ix.rdb$index_name = sg.rdb$index_name and sg.rdb$field_name = rf.rdb$field_name
where
    rf.rdb$relation_name = @table"
        Dim query As ISqlQuery = m_DBTypesFactory.CreateSqlQuery(sql, "ObtainColumnsSql")
        query.ShouldPerformValidation = False
        ' The table name is bound to @table as a parameter rather than written into the SQL text.
        query.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "table", tableName)

        Return query
    End Function

    Public Function ObtainForeignKeys() As IList(Of IForeignKeyDefinition) Implements ISchemaFactory.ObtainForeignKeys
        ' Return an empty list.
        Return New List(Of IForeignKeyDefinition)()
    End Function

    Public Function CreateColumnDefinition() As IColumnDefinition Implements ISchemaFactory.CreateColumnDefinition
        Return New ColumnDefinition()
    End Function

    Public Function CreateTableDefinition() As ITableDefinition Implements ISchemaFactory.CreateTableDefinition
        Return New TableDefinition()
    End Function

    Public Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory Implements ISchemaFactory.ObtainDatabaseTypesFactory
        ' This returns a new factory, separate from m_DBTypesFactory, so the connection string
        ' held by this class is not set on it here.
        Return New DatabaseTypesFactoryFirebird()
    End Function

    Public ReadOnly Property SupportedDatabaseTypeName As String Implements ISchemaFactory.SupportedDatabaseTypeName
        Get
            Return "Firebird"
        End Get
    End Property

    Public ReadOnly Property DatabaseType As DatabaseType Implements ISchemaFactory.DatabaseType
        Get
            Return DatabaseType.Firebird
        End Get
    End Property
End Class
