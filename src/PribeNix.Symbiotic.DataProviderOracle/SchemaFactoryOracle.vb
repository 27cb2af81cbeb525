' Reads Oracle schema metadata (the current user's tables and views, their columns with precision,
' scale, type and a primary-key flag, and referential constraints) and maps the rows into
' TableDefinition, ColumnDefinition and ForeignKeyDefinition objects. Every query, parameter and
' loader comes from m_DBTypesFactory, so SetConnectionString has to run before any Obtain method.
' ObtainTables first loads table names, then builds one column query per table, runs them together
' through ParallelLoadItems and attaches each result list to its table by index. TableDefinition
' is a plain holder whose template and relation lists start empty while Columns stays Nothing
' until assigned.
Imports System.Collections.Generic
Imports System.Data
Imports System.Text
Imports PribeNix.Symbiotic

Public Class SchemaFactoryOracle
    Implements ISchemaFactory

    ''' <summary>
    ''' Holds the connection string and creates every query, parameter and loader this class uses.
    ''' </summary>
    Dim m_DBTypesFactory As IDatabaseTypesFactory

    Sub New()
        ' Each schema factory gets its own types factory, so a connection string set here does not
        ' reach other instances.
        m_DBTypesFactory = New DatabaseTypesFactoryOracle
    End Sub

    Public ReadOnly Property DatabaseType() As DatabaseType Implements ISchemaFactory.DatabaseType
        Get
            Return DatabaseType.Oracle
        End Get
    End Property

    Public Sub SetConnectionString(ByVal connectionString As String) Implements ISchemaFactory.SetConnectionString
        ' Queries read the connection string from the types factory, not from this class.
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    ' Responsible for obtaining list of the tables in db
    Public Function ObtainTables() As IList(Of ITableDefinition) Implements ISchemaFactory.ObtainTables


        ' Load Tables
        Dim tableSqlQuery As ISqlQuery = m_DBTypesFactory.CreateSqlQuery("select 0 AS id, object_name name from user_objects where object_type in('TABLE','VIEW')", "SchemaFactoryOracle.ObtainTables")
        tableSqlQuery.ShouldPerformValidation = False

        ' The table query selects the constant 0 as id, so every loaded TableDefinition has Id 0
        ' and only Name tells tables apart; views are returned alongside tables.
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader
        Dim loadedTables As IList(Of TableDefinition) = loader.ObtainItems(Of TableDefinition)(m_DBTypesFactory, tableSqlQuery)

        Dim tableColumnLoadQueries As IList(Of ISqlQuery) = New List(Of ISqlQuery)
        ' One column query per table; with no tables the list stays empty and no columns are
        ' loaded.
        For i As Integer = 0 To loadedTables.Count - 1
            Dim table As ITableDefinition = loadedTables(i)
            ' The decodes map a null precision or scale to -1, so a VARCHAR2 column yields -1 for
            ' both. Is_Primary_Key is 1 only when the column holds position 1 of a 'P' constraint
            ' not owned by SYSTEM, so in a two-column key only the first column reads 1. The SQL
            ' matches ObtainColumns and must change with it.
            Dim columnSqlQuery As SqlQuerySimple = m_DBTypesFactory.CreateSqlQuery("SELECT v.TABLE_NAME, v.COLUMN_NAME name,decode( v.data_precision,null, -1,v.data_precision) data_precision,decode(v.data_scale,null,-1,v.data_scale) data_scale, v.data_type user_type_id, v.column_id ," & _
"Decode((Select DISTINCT cons.constraint_type FROM all_constraints cons, all_cons_columns cols WHERE cols.table_name = v.table_name And cols.column_name = v.column_name AND cons.constraint_type = :p AND cons.constraint_name = cols.constraint_name AND cons.owner = cols.owner and cols.position=1 and cons.owner <> :own and cols.owner = v.owner ) ,:p,1,0) as Is_Primary_Key " & _
"FROM SYS.ALL_tab_COLUMNS v WHERE v.TABLE_NAME = :tablenm AND v.OWNER = USER ", "SchemaFactoryOracle.ObtainColumns")
            columnSqlQuery.ShouldPerformValidation = False
            ' The name p appears twice in the SQL, once as the subquery's constraint filter and
            ' once as the value decode matches, so one parameter serves both.
            columnSqlQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "p", "P")
            columnSqlQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "tablenm", table.Name)
            columnSqlQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "own", "SYSTEM")

            ' ParallelLoadItems takes untyped queries, so the row type is carried on each query
            ' instead of as a generic argument.
            columnSqlQuery.ReturnType = GetType(ColumnDefinition)
            tableColumnLoadQueries.Add(columnSqlQuery)

        Next

        ' Results come back in the same order as tableColumnLoadQueries, so entry i belongs to
        ' loadedTables(i). The loop below depends on that pairing.
        Dim tableColumnItemList As IList(Of IList) = loader.ParallelLoadItems(tableColumnLoadQueries)

        ' Relies on ParallelLoadItems returning one list per query in query order.
        For i As Integer = 0 To loadedTables.Count - 1
            Dim table As TableDefinition = loadedTables(i)
            Dim columns As New List(Of IColumnDefinition)
            ' The DirectCast throws if a result list is not an IList(Of ColumnDefinition); the
            ' copy into a new list is needed because IList(Of ColumnDefinition) cannot be assigned
            ' to IList(Of IColumnDefinition).
            columns.AddRange(DirectCast(tableColumnItemList(i), IList(Of ColumnDefinition)))
            table.Columns = columns
        Next

        ' Same widening copy as for columns, from TableDefinition to ITableDefinition.
        Dim tables As New List(Of ITableDefinition)
        tables.AddRange(loadedTables)

        Return tables

    End Function

    ''' <summary>
    ''' Loads the columns of a single table with the same SQL and parameters as ObtainTables, but
    ''' runs it alone through ObtainItems and does not touch table.Columns.
    ''' </summary>
    Public Function ObtainColumns(ByVal table As ITableDefinition) As IList(Of IColumnDefinition) _
        Implements ISchemaFactory.ObtainColumns

        ' Load Columns and their properties
        Dim sqlQueryColumn As SqlQuerySimple = _
      m_DBTypesFactory.CreateSqlQuery("SELECT v.TABLE_NAME, v.COLUMN_NAME name,decode( v.data_precision,null, -1,v.data_precision) data_precision,decode(v.data_scale,null,-1,v.data_scale) data_scale, v.data_type user_type_id, v.column_id ," & _
"Decode((Select DISTINCT cons.constraint_type FROM all_constraints cons, all_cons_columns cols WHERE cols.table_name = v.table_name And cols.column_name = v.column_name AND cons.constraint_type = :p AND cons.constraint_name = cols.constraint_name AND cons.owner = cols.owner and cols.position=1 and cons.owner <> :own and cols.owner = v.owner ) ,:p,1,0) as Is_Primary_Key " & _
"FROM SYS.ALL_tab_COLUMNS v WHERE v.TABLE_NAME = :tablenm AND v.OWNER = USER ", "SchemaFactoryOracle.ObtainColumns")
        sqlQueryColumn.ShouldPerformValidation = False
        sqlQueryColumn.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "p", "P")
        sqlQueryColumn.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "tablenm", table.Name)
        sqlQueryColumn.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "own", "SYSTEM")
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader
        Dim loadedColumns As IList(Of ColumnDefinition) = loader.ObtainItems(Of ColumnDefinition)(m_DBTypesFactory, sqlQueryColumn)

        Dim columns As New List(Of IColumnDefinition)
        columns.AddRange(loadedColumns)
        Return columns

    End Function

    ''' <summary>
    ''' Unlike the table and column queries, this one has no owner filter, so it returns every
    ''' referential constraint visible through the all_ views. Each row is one constrained column,
    ''' so a two-column foreign key gives two rows sharing a constraint_name. The c_pk join resolves
    ''' the constraint being referenced, giving its table as referencetable.
    ''' </summary>
    Public Function ObtainForeignKeys() As IList(Of IForeignKeyDefinition) _
        Implements ISchemaFactory.ObtainForeignKeys

        ' Load Foreign Keys
        Dim builder As New StringBuilder
        builder.Append("SELECT a.table_name parenttable, a.column_name, a.constraint_name,c_pk.table_name referencetable")
        builder.Append(" FROM all_cons_columns a")
        builder.Append(" JOIN all_constraints c ON a.owner = c.owner AND a.constraint_name = c.constraint_name")
        builder.Append(" JOIN all_constraints c_pk ON c.r_owner = c_pk.owner AND c.r_constraint_name = c_pk.constraint_name")
        ' :r is bound to 'R' below, which selects referential constraints only.
        builder.Append(" WHERE c.constraint_type = :r")

        Dim sfkQuery As String = builder.ToString
        Dim sqlQueryFKeys As ISqlQuery = m_DBTypesFactory.CreateSqlQuery(sfkQuery, "SchemaFactoryOracle.ObtainForeignKeys")
        sqlQueryFKeys.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "r", "R")
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader
        Dim loadedForeignKeys As IList(Of ForeignKeyDefinition) = loader.ObtainItems(Of ForeignKeyDefinition)(m_DBTypesFactory, sqlQueryFKeys)

        Dim fkeys As New List(Of IForeignKeyDefinition)
        fkeys.AddRange(loadedForeignKeys)

        Return fkeys

    End Function

    ''' <summary>
    ''' Returns an empty definition; nothing is read from the database.
    ''' </summary>
    Public Function CreateColumnDefinition() As IColumnDefinition Implements ISchemaFactory.CreateColumnDefinition
        Return New ColumnDefinition
    End Function

    ''' <summary>
    ''' The new table has empty template and relation lists and Columns set to Nothing.
    ''' </summary>
    Public Function CreateTableDefinition() As ITableDefinition Implements ISchemaFactory.CreateTableDefinition
        Return New TableDefinition
    End Function

    ''' <summary>
    ''' Returns a new types factory, not the instance that SetConnectionString configured.
    ''' </summary>
    Public Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory Implements ISchemaFactory.ObtainDatabaseTypesFactory
        Return New DatabaseTypesFactoryOracle
    End Function

    Public ReadOnly Property SupportedDatabaseTypeName As String Implements ISchemaFactory.SupportedDatabaseTypeName
        Get
            Return "Oracle"
        End Get
    End Property
End Class

''' <summary>
''' DatabaseTable names user_tables, while ObtainTables reads user_objects and so also returns
''' views.
''' </summary>
<DatabaseTable("user_tables")>
<System.Diagnostics.DebuggerDisplay("TableDefinition: {m_Id} {m_Name} {m_ObjectName}")>
Public Class TableDefinition
    Implements ITableDefinition

    Private m_Id As Integer
    Private m_Name As String
    Private m_ObjectName As String
    Private m_Columns As IList(Of IColumnDefinition)
    Private m_Include As Boolean
    Private m_Template As TemplateInfo
    Private m_ImplementsTemplates As IList(Of TemplateInfo)
    Private m_Relations As IList(Of IForeignKeyDefinition)

    ''' <summary>
    ''' Only the two lists are created here; Columns and ObjectTemplate stay Nothing until set.
    ''' </summary>
    Sub New()
        m_ImplementsTemplates = New List(Of TemplateInfo)
        m_Relations = New List(Of IForeignKeyDefinition)
    End Sub

    Public Property Include As Boolean Implements ITableDefinition.Include
        Get
            Return m_Include
        End Get
        Set(ByVal value As Boolean)
            m_Include = value
        End Set
    End Property

    Public Property Id As Integer Implements ITableDefinition.Id
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property Name As String Implements ITableDefinition.Name
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property ObjectName As String Implements ITableDefinition.ObjectName
        Get
            Return m_ObjectName
        End Get
        Set(ByVal value As String)
            m_ObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' ObtainTables fills this with a new list per table; a table built any other way returns
    ''' Nothing here until assigned.
    ''' </summary>
    Public Property Columns As System.Collections.Generic.IList(Of IColumnDefinition) Implements ITableDefinition.Columns
        Get
            Return m_Columns
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of IColumnDefinition))
            m_Columns = value
        End Set
    End Property

    Public Property ObjectTemplate() As TemplateInfo Implements ITableDefinition.ObjectTemplate
        Get
            Return m_Template
        End Get
        Set(ByVal Value As TemplateInfo)
            m_Template = Value
        End Set
    End Property

    Public Property ImplementsTemplates As IList(Of TemplateInfo) Implements ITableDefinition.ImplementsTemplates
        Get
            Return m_ImplementsTemplates
        End Get
        Set(value As IList(Of TemplateInfo))
            m_ImplementsTemplates = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list; nothing shown here adds to it, so foreign keys from
    ''' ObtainForeignKeys must be attached by the caller.
    ''' </summary>
    Public Property Relations As IList(Of IForeignKeyDefinition) Implements ITableDefinition.Relations
        Get
            Return m_Relations
        End Get
        Set(value As IList(Of IForeignKeyDefinition))
            m_Relations = value
        End Set
    End Property


End Class
