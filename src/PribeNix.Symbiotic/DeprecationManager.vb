''' <summary>
''' Loads the Deprecated rows for one topic and application version, and checks table and column
''' names against them. Each match either throws DeprecatedDataObjectUseException or writes a trace
''' message. The factory constructor copies topic and version from the factory and builds the
''' parameterised query. Rows are read under a lock on the first check and then reused until
''' ClearDeprecatedItems resets the flag and rebuilds the query. A caught read failure is added to
''' an error list instead of being thrown.
''' </summary>
<System.CLSCompliant(True)> _
Public Class DeprecationManager

#Region " constructor overloads "

    ''' <summary>
    ''' Leaves the factory unset; BuildSelectSql, the loader and the trace calls all go through
    ''' m_Factory, so checking needs the factory overload.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal factory As IDatabaseTypesFactory)
        Me.DeprecationTopic = factory.DeprecationTopic
        Me.ApplicationVersion = factory.ApplicationVersion
        m_Factory = factory
        ' Runs after topic and version are copied, because the query's parameter values are taken
        ' from those fields when it is built.
        BuildSelectSql()
    End Sub

#End Region

#Region " data "

    Private m_Factory As IDatabaseTypesFactory
    Private m_ApplicationVersion As Decimal
    Private m_DeprecationTopic As String
    ''' <summary>
    ''' Starts empty, so the checks loop over nothing until a load succeeds; a successful load
    ''' replaces the whole list.
    ''' </summary>
    Private m_DeprecatedItems As System.Collections.Generic.IList(Of DeprecatedItem) = New System.Collections.Generic.List(Of DeprecatedItem)
    ''' <summary>
    ''' Set by ObtainDeprecatedItems even after a caught read failure, so the load is not retried
    ''' until ClearDeprecatedItems.
    ''' </summary>
    Private m_DeprecatedItemsChecked As Boolean
    ''' <summary>
    ''' Collects caught DatabaseReadException instances; ClearDeprecatedItems does not empty it.
    ''' </summary>
    Private m_Errors As System.Collections.Generic.IList(Of System.Exception) = New System.Collections.Generic.List(Of System.Exception)
    Private m_LockObject As Object = New Object
    Private m_DeprecationSql As ISqlQuery

#End Region

#Region " checked deprecated objects "

    ''' <summary>
    ''' The lock means threads making the first check at the same time trigger only one load.
    ''' </summary>
    Private Sub CheckDeprecated()
        SyncLock m_LockObject
            If m_DeprecatedItemsChecked = True Then
                ' operation already carried out
            Else
                ObtainDeprecatedItems()
            End If
        End SyncLock
    End Sub

    Public Sub ClearDeprecatedItems()

        SyncLock m_LockObject

            m_DeprecatedItems.Clear()
            m_DeprecatedItemsChecked = False
            ' Rebuilt so that changes to ApplicationVersion or DeprecationTopic made since
            ' construction apply to the next load.
            BuildSelectSql()

        End SyncLock

    End Sub

#End Region
#Region " is the entire table deprecated "

    ''' <summary>
    ''' Throws a deprecation exception if the deprecated table exception is set.
    ''' </summary>
    ''' <param name="tableName">The table name to check.</param>
    Public Overridable Sub CheckTableName(ByVal tableName As String)

        CheckDeprecated()

        ' deprecation table has a whole tablename
        For i As Integer = 0 To m_DeprecatedItems.Count - 1

            Dim o As DeprecatedItem = m_DeprecatedItems(i)

            ' Both names are lowered before comparing, so Orders matches ORDERS; rows naming a
            ' single column are ignored by this whole-table check.
            If tableName.ToLower() = o.TableName.ToLower() Then
                If o.ColumnName.Trim = "*" Then
                    If o.ThrowException = True Then
                        Throw New DeprecatedDataObjectUseException("Deprecated database object. Table: " & tableName)
                    Else
                        m_Factory.CreateTracer.Trace(500, "Deprecation", "Deprecated database object. Table: " & tableName)
                    End If
                End If
            End If
        Next

    End Sub

#End Region
#Region " is the entire column deprecated "

    ''' <summary>
    ''' Throws a deprecation exception if the deprecated table or column exception is set.
    ''' </summary>
    ''' <param name="tableName">The table name to check.</param>
    ''' <param name="columnName">The column name to check.</param>
    Public Overridable Sub CheckColumnName(ByVal tableName As String, ByVal columnName As String)

        CheckDeprecated()

        ' deprecation table has a whole tablename and a whole table
        For i As Integer = 0 To m_DeprecatedItems.Count - 1

            Dim o As DeprecatedItem = m_DeprecatedItems(i)

            If tableName.ToLower() = o.TableName.ToLower() Then
                ' Matches a * row or the exact column, ignoring case. For example, a row with
                ' TableName Orders and ColumnName * flags every column of Orders.
                If (o.ColumnName.Trim = "*") Or _
                    (columnName.ToLower() = o.ColumnName.ToLower()) Then
                    ' The first throwing match ends the loop; each non-throwing match writes its
                    ' own trace, so two matching rows trace twice.
                    If o.ThrowException = True Then
                        Throw New DeprecatedDataObjectUseException("Deprecated database object. Table: " & tableName & " Column: " & columnName)
                    Else
                        m_Factory.CreateTracer.Trace(501, "Deprecation", "Deprecated database object. Table: " & tableName & " Column: " & columnName)
                    End If
                End If
            End If
        Next

    End Sub

#End Region

#Region " private implementation "

#Region " deprecated object sql "

    Public Property ApplicationVersion() As Decimal
        Get
            Return m_ApplicationVersion
        End Get
        Set(ByVal value As Decimal)
            m_ApplicationVersion = value
        End Set
    End Property

    Public Property DeprecationTopic() As String
        Get
            Return m_DeprecationTopic
        End Get
        Set(ByVal value As String)
            m_DeprecationTopic = value
        End Set
    End Property

    Public Property DeprecationSql() As ISqlQuery
        Get
            Return m_DeprecationSql
        End Get
        Set(ByVal value As ISqlQuery)
            m_DeprecationSql = value
        End Set
    End Property

    Protected Overridable Sub BuildSelectSql()

        Dim query As ISqlQuery

        ' DB2LUW gets positional ? markers, so the topic parameter must be added before the
        ' version parameter, as done below; other databases use named markers built from the
        ' factory's parameter character.
        If m_Factory.DatabaseType() = DatabaseType.DB2LUW Then
            query = m_Factory.CreateSqlQuery("Select * from Deprecated where TopicName= ? and Version= ?", "DeprecationManager.BuildSelectSql")
        Else
            query = m_Factory.CreateSqlQuery("Select * from Deprecated where TopicName= " & m_Factory.ObtainDatabaseParameterCharacter() & "topicname and Version= " & m_Factory.ObtainDatabaseParameterCharacter() & "version", "DeprecationManager.BuildSelectSql")
        End If

        ' A connection is created only so the factory can build provider-specific parameters; it
        ' is closed at once, and the parameters are used after that.
        Dim connection As System.Data.Common.DbConnection = m_Factory.CreateConnection()
        Dim topicParameter As System.Data.Common.DbParameter = m_Factory.CreateParameter(connection, "topicname", DbType.String)
        Dim versionParameter As System.Data.Common.DbParameter = m_Factory.CreateParameter(connection, "version", DbType.Decimal)
        connection.Close()

        ' An empty or Nothing topic is replaced before binding, and the field itself changes, so
        ' DeprecationTopic afterwards returns X.
        If String.IsNullOrEmpty(m_DeprecationTopic) Then
            m_DeprecationTopic = "X"
        End If

        topicParameter.Value = m_DeprecationTopic
        versionParameter.Value = m_ApplicationVersion
        query.AddParameter(topicParameter)
        query.AddParameter(versionParameter)

        m_DeprecationSql = query

    End Sub

#End Region

#Region " populate deprecated objects "

    Public Overridable Function ObtainDeprecatedItems() As System.Collections.Generic.IList(Of DeprecatedItem)

        Dim loader As IObjectLoader = m_Factory.CreateObjectLoader()

        Try
            ' Only DatabaseReadException is caught; any other exception propagates before the flag
            ' is set, so the next check tries again.
            m_DeprecatedItems = loader.ObtainItems(Of DeprecatedItem)(m_Factory, m_DeprecationSql)
        Catch ex As DatabaseReadException
            ' nothing more we can do really
            m_Errors.Add(ex)
        End Try

        ' Reached both on success and after a caught read failure, which leaves the previous list
        ' in place.
        m_DeprecatedItemsChecked = True
        Return m_DeprecatedItems

    End Function

    Public Function ObtainErrors() As System.Collections.Generic.IList(Of System.Exception)

        Return m_Errors

    End Function

#End Region

#End Region

End Class
