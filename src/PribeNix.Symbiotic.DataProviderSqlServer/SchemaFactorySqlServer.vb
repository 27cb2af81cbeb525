Option Strict On
Option Explicit On
Imports System.Data.SqlClient
Imports System.Data.Common
Imports PribeNix.Symbiotic
Imports System.Text

''' <summary>
''' Class to explore and extract the existing database schema for User Tables for SQLSERVER.
''' </summary>
''' <remarks>
''' Factory class that instantiates and returns classes that represent:
''' 1) A database type to create a connection to the SQL SERVER database.
''' 2) A SQL Database structure object that represents the schema.
''' The Database structure object contains a collection of tables objects.
''' Each table object contains:
''' - A collection of fields, (the field definitions are obtained from the system table information and take their names and order from the data as stored in the database itself)
''' - A collection of foreign keys -&gt; indicating tables that this object is a child of.
''' The database structureObject contains a collection of tables that are 'children' of the database itself.
'''
''' The SQLServer specific query detail for SQlServer differs from other versions, since it directly queries the system tables
''' related to each of the major object types.
''' </remarks>
Public Class SchemaFactorySqlServer
    Implements ISchemaFactory

    ''' <summary>
    ''' Every query runs against this factory's connection string, so SetConnectionString must
    ''' be called before any Obtain method.
    ''' </summary>
    Private m_DBTypesFactory As DatabaseTypesFactorySqlServer

    ''' <summary>
    '''  Create the schema factory with a SQL Server database types factory.
    ''' </summary>
    Public Sub New()
        m_DBTypesFactory = New DatabaseTypesFactorySqlServer
    End Sub



    Public ReadOnly Property DatabaseType As Symbiotic.DatabaseType Implements Symbiotic.ISchemaFactory.DatabaseType
        Get
            Return Symbiotic.DatabaseType.MSSqlServer
        End Get
    End Property


    ''' <summary>
    '''  Set the factory's connection string. Do this when instantiating this object, or as soon as possible after.
    ''' </summary>
    ''' <param name="connectionString">The database connection string.</param>
    ''' <remarks>Use to set the connection string. Use a connection string compatible with the database being intercepted.
    ''' </remarks>
    Public Sub SetConnectionString(connectionString As String) Implements Symbiotic.ISchemaFactory.SetConnectionString
        m_DBTypesFactory.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' Obtain the user tables and views in the database defined for the connection string,
    ''' together with their columns.
    ''' </summary>
    ''' <remarks>Get the list of tables and views defined for the database connection. The columns of each
    ''' table are loaded and include the primary key detail.</remarks>
    Public Function ObtainTables() As System.Collections.Generic.IList(Of Symbiotic.ITableDefinition) Implements Symbiotic.ISchemaFactory.ObtainTables
        ' Obtain a list of tables. 
        Dim target = m_DBTypesFactory.CreateSqlQuery("SELECT object_id id, name,type from sys.objects o where o.type in (@UserTables,@Views) and is_ms_shipped=0 order by type", "SchemaFactorySqlServer.ObtainTables")
        ' "order by type" puts all user tables ('U') before views ('V'). is_ms_shipped=0
        ' leaves out objects shipped with SQL Server.
        target.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "UserTables", "U")
        target.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "Views", "V")

        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader()
        Dim tables = loader.ObtainItems(Of TableDefinition)(m_DBTypesFactory, target)


        ' Setup ready for the object loader to obtain the entire set of columns in a single set.
        ' For each of the tables that we are carrying out, define a separate Query to obtain the columns for that table.
        Dim targetList As IList(Of ISqlQuery) = New List(Of ISqlQuery)

        ' For Each of the tables in the loaded table list, 
        '       1) add a corresponding query for obtaining the columns, 
        '       2) define an empty columns list & add the loaded table
        '
        For i = 0 To tables.Count - 1

            ' Each pass adds exactly one query, in the same order as tables. Skipping a table
            ' here would shift every later result onto the wrong table.
            Dim table As ITableDefinition = tables(i)

            ' Define the query for this specific table.
            ' Get the columns and the primary key detail if the column is a primary key for
            ' the specific table. Note that identity is obtained from the sys.all_columns, not
            ' sys.columns - part of the oddity of how identity is handled differently between
            ' sys.columns and sys.all_columns for the purposes of copying.
            Dim tColumn As ISqlQuery = m_DBTypesFactory.CreateSqlQuery("select c.*, isnull((SELECT i.is_primary_key FROM sys.indexes AS i INNER JOIN sys.index_columns AS ic ON  i.OBJECT_ID = ic.OBJECT_ID	AND i.index_id = ic.index_id and i.is_primary_key = 1  and  COL_NAME(ic.OBJECT_ID,ic.column_id)  = c.name and OBJECT_NAME(ic.OBJECT_ID) = t.name ),0)  is_primary_key from sys.all_columns c join sys.objects t on c.object_id=t.object_id where c.object_id = @id", "SchemaFactorySqlServer.ObtainColumns")
            ' We want to return column definitions into a collection of ColumnDefinitions.
            tColumn.ReturnType = GetType(ColumnDefinition)
            ' The id is passed as a string parameter and compared with the integer object_id,
            ' so SQL Server converts the string to int for the comparison.
            tColumn.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "id", table.Id)
            targetList.Add(tColumn)
        Next i

        ' The targetList is derived from the output of the tables obtained from the database, (each target from the derived from each table)
        ' Now load the sets of columns associated with each of the tables in a table to column format
        ' Obtain the results. The results will be a list of lists with the same index as the targetList, so resultitems(0) contains the results
        ' of targetList(0) and ultimately tables(0), resultitems(2) contains the list of columns returned from targetlist(2) and 
        ' table(2).
        Dim resultitems As IList(Of IList) = loader.ParallelLoadItems(targetList)

        ' Tables and results are paired by index only. This relies on ParallelLoadItems
        ' returning one result per query, in targetList order.
        For i = 0 To tables.Count - 1
            Dim table As TableDefinition = tables(i)
            Dim columnList As List(Of IColumnDefinition) = New List(Of IColumnDefinition)
            ' The cast depends on each query's ReturnType being ColumnDefinition, as set in
            ' the loop above.
            columnList.AddRange(CType(resultitems(i), IList(Of ColumnDefinition)))
            ' Columns receives a new List copy, so later edits to it do not change the
            ' loader's result list.
            table.Columns = columnList
        Next
        Dim tableList As List(Of ITableDefinition) = New List(Of ITableDefinition)
        tableList.AddRange(tables)
        Return tableList
    End Function

    ''' <summary>
    ''' Obtain a single tables details
    ''' </summary>
    ''' <remarks>Get the columns defined for the given table, including the primary key detail of each column.</remarks>
    Public Function ObtainColumns(ByVal table As ITableDefinition) As System.Collections.Generic.IList(Of Symbiotic.IColumnDefinition) Implements Symbiotic.ISchemaFactory.ObtainColumns
        ' Get the columns and the primary key detail if the column is a primary key for
        ' the specific table. Note that identity is obtained from the sys.all_columns, not
        ' sys.columns - part of the oddity of how identity is handled differently between
        ' sys.columns and sys.all_columns for the purposes of copying.
        Dim tColumn As ISqlQuery = m_DBTypesFactory.CreateSqlQuery("select c.*, isnull((SELECT i.is_primary_key FROM sys.indexes AS i INNER JOIN sys.index_columns AS ic ON  i.OBJECT_ID = ic.OBJECT_ID	AND i.index_id = ic.index_id and i.is_primary_key = 1  and  COL_NAME(ic.OBJECT_ID,ic.column_id)  = c.name and OBJECT_NAME(ic.OBJECT_ID) = t.name ),0)  is_primary_key from sys.all_columns c join sys.objects t on c.object_id=t.object_id where c.object_id = @id", "SchemaFactorySqlServer.ObtainColumns")
        ' is_primary_key is 1 when the column is in the table's primary key index and 0
        ' otherwise, because isnull turns an empty subquery into 0. The key is matched by
        ' column name and table name.
        tColumn.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "id", table.Id)
        ' Use the object loader to obtain a table of columns.
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader()
        ' ObtainItems(Of ColumnDefinition) fixes the item type, so no ReturnType is set here,
        ' unlike in ObtainTables.
        Dim columns = loader.ObtainItems(Of ColumnDefinition)(m_DBTypesFactory, tColumn)
        Dim columnList As List(Of IColumnDefinition) = New List(Of IColumnDefinition)
        columnList.AddRange(columns)
        Return columnList
    End Function


    ''' <summary>
    ''' Identify the foreign keys associated to specific tables in the database
    ''' </summary>
    ''' <remarks>Get the list of foreign keys referred to by child tables for each table</remarks>
    Public Function ObtainForeignKeys() As IList(Of Symbiotic.IForeignKeyDefinition) Implements Symbiotic.ISchemaFactory.ObtainForeignKeys
        ' Note that we don't prepare parameters for this. 
        ' If you do, then you need to set the SqlServer parameter name as @param to match the use of the query string, as
        ' a named parameter will cause Sql server to interpret in it's place.
        Dim sqlString As New StringBuilder()
        ' sys.foreign_key_columns has one row per column of a key, so a multi-column key
        ' yields several rows with the same constraint_object_id. child_col is the column name
        ' in the referenced table, and parent_col the one in the referencing table.
        sqlString.Append("select fk.constraint_object_id, pt.name ParentTable, fk.parent_object_id ParentTableId, fk.parent_column_id,COL_NAME(fk.parent_object_id, fk.parent_column_id) parent_col, ct.name ReferencedTable, fk.referenced_object_id ReferencedTableId, fk.referenced_column_id,COL_NAME(fk.referenced_object_id ,fk.referenced_column_id) child_col")
        sqlString.Append(" from sys.foreign_key_columns as fk ")
        sqlString.Append(" inner join sys.tables pt on fk.parent_object_id = pt.object_id ")
        ' The inner joins to sys.tables keep only keys where both tables are user tables. Rows
        ' are ordered by parent table name only, so the order within one table is not fixed.
        sqlString.Append(" inner join sys.tables ct on fk.referenced_object_id = ct.object_id order by pt.name ")
        Dim tSql As String = sqlString.ToString
        Dim foreignKeyQuery As ISqlQuery = m_DBTypesFactory.CreateSqlQuery(tSql, "SchemaFactorySqlServer.ObtainForeignKeys")
        Dim loader As IObjectLoader = m_DBTypesFactory.CreateObjectLoader()
        Dim foreignKeys As IList(Of ForeignKeyDefinition) = loader.ObtainItems(Of ForeignKeyDefinition)(m_DBTypesFactory, foreignKeyQuery)


        Dim foreignKeyList As List(Of IForeignKeyDefinition) = New List(Of IForeignKeyDefinition)
        foreignKeyList.AddRange(foreignKeys)
        Return foreignKeyList
    End Function


    Public Function CreateColumnDefinition() As Symbiotic.IColumnDefinition Implements Symbiotic.ISchemaFactory.CreateColumnDefinition
        Return New ColumnDefinition
    End Function

    Public Function CreateTableDefinition() As Symbiotic.ITableDefinition Implements Symbiotic.ISchemaFactory.CreateTableDefinition
        Return New TableDefinition
    End Function

    ''' <summary>
    ''' Returns this schema's database name. Used to ensure that DatabaseFactories only process schema created
    ''' for the database-type they are mapped to.
    ''' </summary>
    Public ReadOnly Property SupportedDatabaseTypeName As String Implements Symbiotic.ISchemaFactory.SupportedDatabaseTypeName
        Get
            Return "Sql Server"
        End Get
    End Property

    ''' <summary>
    ''' This returns a new factory, not m_DBTypesFactory, so it does not carry the connection
    ''' string given to SetConnectionString.
    ''' </summary>
    Public Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory Implements Symbiotic.ISchemaFactory.ObtainDatabaseTypesFactory
        Return New DatabaseTypesFactorySqlServer
    End Function

End Class
