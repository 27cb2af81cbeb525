Imports System.Data.Common
Imports PribeNix.Symbiotic.DataProvider

''' <summary>
''' The base of every database's factory. A subclass sets DatabaseType, opens its driver's
''' connection and names its SQL builders; the rest is shared.
''' </summary>
Public MustInherit Class DatabaseTypesFactory
    Implements IDatabaseTypesFactory

    ''' <summary>
    ''' Assigned only by subclasses through the protected setter; PropertyTypeToDatabaseType passes
    ''' it to the type map, so it must be set before any lookup.
    ''' </summary>
    Private m_DatabaseType As DatabaseType
    ''' <summary>
    ''' Starts as Unset, the enum's first member, until a subclass assigns DateTime or DateTime2.
    ''' </summary>
    Private m_DefaultDateTimeType As DateTimeType
    ''' <summary>
    ''' One map per factory; PropertyTypeToDatabaseType asks it for a dictionary on every call.
    ''' </summary>
    Private m_DataTypeMap As New DataTypeMap
    ''' <summary>
    ''' Created on the first CreateDeprecationManager call and then handed back on every later call.
    ''' </summary>
    Private m_DeprecationManager As DeprecationManager
    ''' <summary>
    ''' Guards only the lazy creation of m_DeprecationManager.
    ''' </summary>
    Private m_LockObject As New Object

    Public Property DatabaseType As DatabaseType Implements IDatabaseTypesFactory.DatabaseType
        Get
            Return m_DatabaseType
        End Get
        Protected Set(value As DatabaseType)
            m_DatabaseType = value
        End Set
    End Property

    Public Property DefaultDateTimeType As DateTimeType Implements IDatabaseTypesFactory.DefaultDateTimeType
        Get
            Return m_DefaultDateTimeType
        End Get
        Protected Set(value As DateTimeType)
            m_DefaultDateTimeType = value
        End Set
    End Property

    Public Property ConnectionString As String Implements IDatabaseTypesFactory.ConnectionString
    Public Property ShouldTraceSql As Boolean Implements IDatabaseTypesFactory.ShouldTraceSql
    Public Property CheckForDeprecatedItems As Boolean Implements IDatabaseTypesFactory.CheckForDeprecatedItems
    Public Property DeprecationTopic As String Implements IDatabaseTypesFactory.DeprecationTopic
    Public Property ApplicationVersion As Decimal Implements IDatabaseTypesFactory.ApplicationVersion

    ''' <summary>
    ''' Returns an open connection, which the caller closes.
    ''' </summary>
    Public MustOverride Function CreateConnection() As DbConnection Implements IDatabaseTypesFactory.CreateConnection

    Public MustOverride Function CreatedSqlBuilder() As ISqlBuilder Implements IDatabaseTypesFactory.CreatedSqlBuilder

    Public MustOverride Function CreateRelationSQLBuilder() As IRelationSqlBuilder Implements IDatabaseTypesFactory.CreateRelationSQLBuilder

    ''' <summary>
    ''' Returns the SQL Server appender unless a subclass overrides this.
    ''' </summary>
    Public Overridable Function CreateSqlAppender() As ISqlValueAppender Implements IDatabaseTypesFactory.CreateSqlAppender
        Return New SqlValueAppenderSqlServer()
    End Function

    ''' <summary>
    ''' A new mapper on each call, holding this factory; ObjectLoader asks for one while loading
    ''' items and again for their relations.
    ''' </summary>
    Public Overridable Function CreateObjectDatabaseMapper() As IObjectDatabaseMapper Implements IDatabaseTypesFactory.CreateObjectDatabaseMapper
        Return New ObjectDatabaseMapper(Me)
    End Function

    Public Overridable Function CreateObjectLoader() As IObjectLoader Implements IDatabaseTypesFactory.CreateObjectLoader
        Return New ObjectLoader(Me)
    End Function

    ''' <summary>
    ''' Callers add parameters afterwards through the query's AddParameter or CreateAndAddParameter.
    ''' </summary>
    Public Overridable Function CreateSqlQuery(sql As String, label As String) As ISqlQuery Implements IDatabaseTypesFactory.CreateSqlQuery
        Return New SqlQuerySimple(sql, label)
    End Function

    Public Overridable Function CreateCommand(connection As DbConnection) As DbCommand Implements IDatabaseTypesFactory.CreateCommand
        Return connection.CreateCommand()
    End Function

    ''' <summary>
    ''' The parameter is made by the command but not added to it; ObjectLoader adds the query's
    ''' parameters to its own command later.
    ''' </summary>
    Public Overridable Function CreateParameter(command As DbCommand, name As String, dbType As DbType) As DbParameter Implements IDatabaseTypesFactory.CreateParameter
        Dim parameter As DbParameter = command.CreateParameter()
        parameter.ParameterName = name
        parameter.DbType = dbType
        Return parameter
    End Function

    Public Overridable Function CreateParameter(connection As DbConnection, name As String, dbType As DbType) As DbParameter Implements IDatabaseTypesFactory.CreateParameter
        ' Builds a command from the connection only to obtain a provider parameter; that command
        ' is not kept.
        Return CreateParameter(CreateCommand(connection), name, dbType)
    End Function

    ''' <summary>
    ''' The DbType of the column's property type: Nullable is unwrapped and enums map as System.Enum.
    ''' </summary>
    Public Overridable Function PropertyTypeToDatabaseType(column As DatabaseColumn) As DbType Implements IDatabaseTypesFactory.PropertyTypeToDatabaseType
        ' Example: an Integer? property unwraps to Integer; a property of any enum type is looked
        ' up as System.Enum, so every enum shares one map entry.
        Dim propertyType As Type = column.PropertyInfo.PropertyType
        propertyType = If(Nullable.GetUnderlyingType(propertyType), propertyType)
        If propertyType.IsEnum Then
            propertyType = GetType(System.Enum)
        End If
        ' The dictionary is requested with DatabaseType and DefaultDateTimeType, so the result
        ' depends on both values the subclass has set.
        Return m_DataTypeMap.CreateTypeMappingDictionaryByDotNetType(DatabaseType, DefaultDateTimeType)(propertyType).DatabaseType
    End Function

    ''' <summary>
    ''' One manager per factory, so the deprecated items are read once.
    ''' </summary>
    Public Overridable Function CreateDeprecationManager() As DeprecationManager Implements IDatabaseTypesFactory.CreateDeprecationManager
        ' The lock keeps two threads that call at once from each creating a manager.
        SyncLock m_LockObject
            If m_DeprecationManager Is Nothing Then
                m_DeprecationManager = New DeprecationManager(Me)
            End If
            Return m_DeprecationManager
        End SyncLock
    End Function

    Public Overridable Function CreateTracer() As ITracer Implements IDatabaseTypesFactory.CreateTracer
        Return New DefaultTracer()
    End Function

    Public Overridable Function CreateSqlTracer() As ISqlTracer Implements IDatabaseTypesFactory.CreateSqlTracer
        Return New DefaultSqlTracer()
    End Function

    Public Overridable Function CreateReturnCollection(itemType As Type) As IList Implements IDatabaseTypesFactory.CreateReturnCollection
        ' Builds List(Of itemType) by reflection, e.g. List(Of Customer) for Customer, so
        ' ObtainItems(Of T) can cast the result to IList(Of T).
        Return CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(itemType)), IList)
    End Function

    Public Overridable Function CreateRowVersion(value As DateTime) As Object Implements IDatabaseTypesFactory.CreateRowVersion
        ' The DateTime is returned unchanged, boxed as Object.
        Return value
    End Function

    Public Overridable Function ObtainCurrentDateTime() As DateTime Implements IDatabaseTypesFactory.ObtainCurrentDateTime
        ' Local time of the machine running this code, not the database server's clock.
        Return DateTime.Now
    End Function

    Public Overridable Function ObtainDatabaseParameterCharacter() As String Implements IDatabaseTypesFactory.ObtainDatabaseParameterCharacter
        ' The marker put before parameter names; overridable for databases that mark them
        ' differently.
        Return "@"
    End Function

End Class
