''' <summary>
''' Reads the schema of one kind of database. The code generator loads its implementations from
''' the provider assemblies.
''' </summary>
Public Interface ISchemaFactory
    ReadOnly Property DatabaseType As DatabaseType
    ReadOnly Property SupportedDatabaseTypeName As String
    Sub SetConnectionString(connectionString As String)
    Function ObtainTables() As IList(Of ITableDefinition)
    Function ObtainColumns(table As ITableDefinition) As IList(Of IColumnDefinition)
    Function ObtainForeignKeys() As IList(Of IForeignKeyDefinition)
    Function CreateColumnDefinition() As IColumnDefinition
    Function CreateTableDefinition() As ITableDefinition
    Function ObtainDatabaseTypesFactory() As IDatabaseTypesFactory
End Interface
