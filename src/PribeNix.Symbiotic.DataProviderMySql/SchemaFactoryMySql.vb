' Reads a MySQL database's schema from information_schema and turns it into table, column and
' foreign-key definitions. Every query goes through the one DatabaseTypesFactoryMySql held in
' m_DBTypesFactory. That factory holds the connection string, builds parameterised queries and
' creates the object loader that returns TableDefinition, ColumnDefinition and
' ForeignKeyDefinition items. The schema filter is the connection string's database value, or "%"
' when there is none. ObtainTables loads table names first, then fetches every table's columns in
' one parallel batch and attaches them by position.
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic
Imports System.Text
Imports PribeNix.Symbiotic

Public Class SchemaFactoryMySql
    Implements ISchemaFactory

    ''' <summary>
    ''' Holds the connection string and builds every query and loader; both constructors create it,
    ''' so it is never Nothing after construction.
    ''' </summary>
    Private m_DBTypesFactory As IDatabaseTypesFactory

    Public Sub New(connectionString As String)
        m_DBTypesFactory = New DatabaseTypesFactoryMySql
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Leaves the connection string unset, so SetConnectionString must run before any Obtain
    ''' method, because each one reads it to get the schema name.
    ''' </summary>
    Public Sub New()
        m_DBTypesFactory = New DatabaseTypesFactoryMySql
    End Sub

    Public Sub SetConnectionString(connectionString As String) Implements ISchemaFactory.SetConnectionString
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Finds the first part of the connection string whose key starts with "database" and returns
    ''' its value as written. If there is no such part, it returns "%", which the queries' LIKE
    ''' matches to every schema.
    ''' </summary>
    Private Function ObtainDatabaseNameFromConnectionString() As String
        For Each part As String In m_DBTypesFactory.ConnectionString.Split(";"c)
            ' Keys match after lowering case and trimming, so " DATABASE=x" also matches; a part
            ' without "=" gives IndexOf -1, so the whole trimmed part is returned.
            If part.ToLower.Trim.StartsWith("database") Then
                ' For example, "Server=h; Database=Shop ;" gives "Shop": the text after the "=".
                Return part.Substring(part.IndexOf("="c) + 1).Trim
            End If
        Next
        Return "%"
    End Function

    Public Function ObtainTables() As IList(Of ITableDefinition) Implements ISchemaFactory.ObtainTables
        Dim dbName = ObtainDatabaseNameFromConnectionString()
        Dim sql = m_DBTypesFactory.CreateSqlQuery("select TABLE_NAME name from information_schema.tables t where t.table_schema not in (@mysql,@information_schema, @performance_schema,@sys) and t.table_schema like @databaseName", "SchemaFactoryMySql.ObtainTables")
        ' The four system schema names are bound as parameters for the not in list, so only user
        ' schemas matching @databaseName remain.
        sql.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "mysql", "mysql")
        sql.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "information_schema", "information_schema")
        sql.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "performance_schema", "performance_schema")
        sql.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "sys", "sys")
        sql.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "databaseName", dbName)
        Dim ol As IObjectLoader = m_DBTypesFactory.CreateObjectLoader
        Dim tables = ol.ObtainItems(Of TableDefinition)(m_DBTypesFactory, sql)
        Dim commands = New List(Of ISqlQuery)
        ' One column query is added per table, in table order, so commands(i) belongs to
        ' tables(i).
        For i = 0 To tables.Count - 1
            Dim table = tables(i)
            Dim columnQuery = m_DBTypesFactory.CreateSqlQuery("SELECT column_name name, ordinal_position Column_Id, column_key, data_type, extra FROM INFORMATION_SCHEMA.COLUMNS c where table_name = @table and c.table_schema like @databaseName", "SchemaFactoryMySql.ObtainColumns")
            columnQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "table", table.Name)
            columnQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "databaseName", dbName)
            ' ReturnType tells the loader which type to build from this query's rows, since
            ' ParallelLoadItems is called without a type argument.
            columnQuery.ReturnType = GetType(ColumnDefinition)
            commands.Add(columnQuery)
        Next
        ' Results are read back by index below, so this relies on ObjList keeping the order of
        ' commands; with tables A and B, ObjList(1) must hold B's columns.
        Dim ObjList = ol.ParallelLoadItems(commands)

        For i = 0 To tables.Count - 1
            Dim table = tables(i)
            Dim columns As New List(Of IColumnDefinition)
            ' A new List is needed because IList(Of ColumnDefinition) cannot be assigned to
            ' IList(Of IColumnDefinition), as generic IList is not covariant.
            columns.AddRange(CType(ObjList(i), IList(Of ColumnDefinition)))
            table.Columns = columns
        Next

        Dim tableList As List(Of ITableDefinition) = New List(Of ITableDefinition)
        tableList.AddRange(tables)
        Return tableList
    End Function

    ''' <summary>
    ''' Runs the same column query as ObtainTables, but alone for one table; only table.Name is read
    ''' from the argument.
    ''' </summary>
    Public Function ObtainColumns(table As ITableDefinition) As IList(Of IColumnDefinition) Implements ISchemaFactory.ObtainColumns
        Dim columnQuery = m_DBTypesFactory.CreateSqlQuery("SELECT column_name name, ordinal_position Column_Id, column_key, data_type, extra FROM INFORMATION_SCHEMA.COLUMNS c where table_name = @table and c.table_schema like @databaseName", "SchemaFactoryMySql.ObtainColumns")
        columnQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "table", table.Name)
        columnQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "databaseName", ObtainDatabaseNameFromConnectionString())
        Dim objectLoader = m_DBTypesFactory.CreateObjectLoader()
        Dim Columns = objectLoader.ObtainItems(Of ColumnDefinition)(m_DBTypesFactory, columnQuery)
        Dim ColumnList = New List(Of IColumnDefinition)
        ColumnList.AddRange(Columns)
        Return ColumnList
    End Function

    Public Function ObtainForeignKeys() As IList(Of IForeignKeyDefinition) Implements ISchemaFactory.ObtainForeignKeys
        Dim sql As New StringBuilder
        ' KEY_COLUMN_USAGE has one row per key column, so a foreign key over two columns gives two
        ' rows with the same constraint_name; rows with a null referenced_table_name, such as
        ' primary and unique keys, are dropped.
        sql.Append("SELECT ke.referenced_table_name ReferencedTable, ke.table_name parenttable, ke.constraint_name " &
                   "FROM information_schema.KEY_COLUMN_USAGE ke " &
                   "WHERE ke.referenced_table_name Is Not NULL and ke.table_schema like @databaseName")
        Dim SqlTmp As String = sql.ToString
        Dim SqlRel = m_DBTypesFactory.CreateSqlQuery(SqlTmp, "SchemaFactoryMySql.ObtainForeignKeys")
        SqlRel.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "databaseName", ObtainDatabaseNameFromConnectionString())
        Dim objectLoader = m_DBTypesFactory.CreateObjectLoader()
        Dim relations = objectLoader.ObtainItems(Of ForeignKeyDefinition)(m_DBTypesFactory, SqlRel)
        Dim relationsList = New List(Of IForeignKeyDefinition)
        relationsList.AddRange(relations)
        Return relationsList
    End Function

    Public Function CreateColumnDefinition() As IColumnDefinition Implements ISchemaFactory.CreateColumnDefinition
        Return New ColumnDefinition()
    End Function

    Public Function CreateTableDefinition() As ITableDefinition Implements ISchemaFactory.CreateTableDefinition
        Return New TableDefinition()
    End Function

    ''' <summary>
    ''' Returns a new DatabaseTypesFactoryMySql rather than the instance held in m_DBTypesFactory.
    ''' </summary>
    Public Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory Implements ISchemaFactory.ObtainDatabaseTypesFactory
        Return New DatabaseTypesFactoryMySql()
    End Function

    Public ReadOnly Property SupportedDatabaseTypeName As String Implements ISchemaFactory.SupportedDatabaseTypeName
        Get
            Return "MySql"
        End Get
    End Property

    Public ReadOnly Property DatabaseType As DatabaseType Implements ISchemaFactory.DatabaseType
        Get
            Return DatabaseType.MySql
        End Get
    End Property

End Class
