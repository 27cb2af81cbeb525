Imports System.Data.Common
Imports System.Data.SQLite
Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProvider

Namespace DataProviderSqlite

    ''' <summary>
    ''' This class is used to create sqlite database items.
    ''' </summary>
    <CLSCompliant(True)>
    Public Class DatabaseTypesFactorySqlite
        Inherits DatabaseTypesFactory

        ''' <summary>
        ''' The lock guards m_Retries, and that counter belongs to the factory instance, not to one
        ''' call. Locked failures on different threads therefore add up to the same limit.
        ''' </summary>
        Private m_LockObject As New Object
        Private m_Retries As Integer

        Public Sub New()
            MyBase.New()
            Me.DatabaseType = Global.PribeNix.Symbiotic.DatabaseType.SQLite
        End Sub

        ''' <summary>
        ''' Only a "database is locked" error is retried. Each one waits 500 ms and calls again, and
        ''' a success resets the counter. Failures one to three raise the count to 3 and retry. The
        ''' fourth makes it 4, resets it and throws.
        ''' </summary>
        Public Overrides Function CreateConnection() As DbConnection
            Try
                Dim conn As New SQLiteConnection(Me.ConnectionString)
                conn.Open()
                SyncLock m_LockObject
                    m_Retries = 0
                End SyncLock
                Return conn
            Catch ex As SQLiteException When ex.Message.Contains("database is locked")
                SyncLock m_LockObject
                    m_Retries += 1
                    ' The sleep happens inside the lock, so other threads hitting a locked
                    ' database wait in line.
                    System.Threading.Thread.Sleep(500)
                    If m_Retries > 3 Then
                        m_Retries = 0
                        Throw New DatabaseConnectionException("Error creating a connection. retries = 4", ex)
                    End If
                End SyncLock
                ' An exception thrown inside this Catch is not caught by the Catch below, so the
                ' retry limit error reaches the caller unwrapped twice over.
                Return CreateConnection()
            Catch ex As Exception
                Throw New DatabaseConnectionException("Error creating a connection.", ex)
            End Try
        End Function

        Public Overrides Function CreatedSqlBuilder() As ISqlBuilder
            Return New SqlBuilderSqlite(Me)
        End Function

        Public Overrides Function CreateRelationSQLBuilder() As IRelationSqlBuilder
            Return New RelationSqlBuilderSqlite(Me)
        End Function

        Public Overrides Function CreateSqlAppender() As ISqlValueAppender
            Return New SqlValueAppenderSqlite()
        End Function

    End Class

End Namespace
