Imports System.Data.Common
Imports Npgsql

Namespace DataProviderPostgreSql

''' <summary>
''' A factory class for creating PostgreSQL Classes
''' </summary>
''' <remarks></remarks>
<CLSCompliant(True)>
Public Class DatabaseTypesFactoryPostgreSql
  Inherits Symbiotic.DatabaseTypesFactory

#Region "Constructors"

  ''' <summary>
  ''' Default Constructor
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    '@-------------------------------------------------------------------------------
    'Name  : New
    '       Default Constructor
    'Called: N/A
    'Calls : 
    'Date  : 5/14/2008
    '--------------------------------------------------------------------------------
    MyBase.New()
    'Must set the mandatory database type
    Me.DatabaseType = Symbiotic.DatabaseType.PostgreSql

  End Sub

#End Region

#Region "Fields -Private"

  ''' <summary>
  ''' A count of conections maded. 
  ''' </summary>
  ''' <remarks></remarks>
  Private m_ConnectionCount As Integer

#End Region

#Region "Methods -Public"

  ''' <summary>
  ''' Create a PostgreSQL Connection
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function CreateConnection() As DbConnection
    '@-------------------------------------------------------------------------------
    'Name  : CreateConnection
    '       Create a PostgreSQL Connection
    'Called: N/A
    'Calls : 
    'Date  : 5/14/2008
    '--------------------------------------------------------------------------------
    Dim con As New NpgsqlConnection(Me.ConnectionString)

    Try
      If Me.ShouldTraceSql Then
      End If

      'The connection counter gets reset whenever it exceeds 1000000
      If m_ConnectionCount > 1000000 Then m_ConnectionCount = 0
      ' The count goes up before Open, so a failed attempt is still counted and appears in the
      ' error message. Once it exceeds 1000000 it restarts: after 1000001 the next call resets it
      ' to 0 and then counts 1.
      m_ConnectionCount += 1
      'Open the connection
      con.Open()

    Catch ex As Exception
      ' The original exception is kept as the inner exception, so the cause of the failed Open is
      ' still available. The connection that did not open is released first.
      con.Dispose()
      Throw New Exception("Error creating connection. Connection Count= " & m_ConnectionCount.ToString, ex)
    End Try
    ' This is reached only after Open succeeds, so the trace lists only opened connections.
    Trace.WriteLine("Connection created: " & m_ConnectionCount.ToString)
    Return con

  End Function

  ''' <summary>
  ''' Creates an instance of a PostgreSQL SQL Builder
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
    '@-------------------------------------------------------------------------------
    'Name  : CreatedSqlBuilder
    '       Creates an instance of a PostgreSQL SQL Builder
    'Called: N/A
    'Calls : 
    'Date  : 5/14/2008
    '--------------------------------------------------------------------------------
    Return New SqlBuilderPostgresSql(Me)
  End Function


  ''' <summary>
  ''' Creates an instance of a PostgreSql Relation SQL Builder
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
    '@-------------------------------------------------------------------------------
    'Name  : CreateRelationSQLBuilder
    '       Creates an instance of a PostgreSql Relation SQL Builder
    'Called: Framework
    'Calls : N/A
    'Date  : 2/22/2010 2:38:42 PM
    '--------------------------------------------------------------------------------
    Return New RelationSqlBuilderPostgreSql(Me)
  End Function

  ''' <summary>
  ''' Unlike the other factory methods, the appender is built without a reference to this factory.
  ''' </summary>
  Public Overrides Function CreateSqlAppender() As ISqlValueAppender
    Return New SqlValueAppenderPostgreSql()
  End Function

  ''' <summary>
  ''' The mapper receives this factory and so works with the same provider settings.
  ''' </summary>
  Public Overrides Function CreateObjectDatabaseMapper() As IObjectDatabaseMapper
    Return New ObjectDatabaseMapper(Me)
  End Function

#End Region

End Class
End Namespace
