Imports System.Data.Common
Imports PribeNix.Symbiotic.DataProvider

''' <summary>
''' Creates the database specific objects of one kind of database: connections, commands,
''' parameters, SQL builders, mappers and loaders.
''' </summary>
Public Interface IDatabaseTypesFactory
    ''' <summary>
    ''' DatabaseType and DefaultDateTimeType are read only here; DatabaseTypesFactory lets only its
    ''' subclasses set them.
    ''' </summary>
    ReadOnly Property DatabaseType As DatabaseType
    ReadOnly Property DefaultDateTimeType As DateTimeType
    Property ConnectionString As String
    Property ShouldTraceSql As Boolean
    Property CheckForDeprecatedItems As Boolean
    Property DeprecationTopic As String
    Property ApplicationVersion As Decimal
    ''' <summary>
    ''' The connection comes back open; the caller closes it, as ObjectLoader does in a Finally
    ''' block.
    ''' </summary>
    Function CreateConnection() As DbConnection
    Function CreatedSqlBuilder() As ISqlBuilder
    Function CreateRelationSQLBuilder() As IRelationSqlBuilder
    Function CreateSqlAppender() As ISqlValueAppender
    Function CreateObjectDatabaseMapper() As IObjectDatabaseMapper
    Function CreateObjectLoader() As IObjectLoader
    Function CreateSqlQuery(sql As String, label As String) As ISqlQuery
    Function CreateCommand(connection As DbConnection) As DbCommand
    Function CreateParameter(command As DbCommand, name As String, dbType As DbType) As DbParameter
    ''' <summary>
    ''' In DatabaseTypesFactory the connection overload builds a command only to create the
    ''' parameter, and neither overload adds the parameter to a command.
    ''' </summary>
    Function CreateParameter(connection As DbConnection, name As String, dbType As DbType) As DbParameter
    Function PropertyTypeToDatabaseType(column As DatabaseColumn) As DbType
    ''' <summary>
    ''' The base implementation returns one shared manager per factory, created on the first call.
    ''' </summary>
    Function CreateDeprecationManager() As DeprecationManager
    Function CreateTracer() As ITracer
    Function CreateSqlTracer() As ISqlTracer
    ''' <summary>
    ''' Must return a list that ObtainItems(Of T) can cast to IList(Of T); the base gives List(Of
    ''' itemType).
    ''' </summary>
    Function CreateReturnCollection(itemType As Type) As IList
    Function CreateRowVersion(value As DateTime) As Object
    Function ObtainCurrentDateTime() As DateTime
    Function ObtainDatabaseParameterCharacter() As String
End Interface
