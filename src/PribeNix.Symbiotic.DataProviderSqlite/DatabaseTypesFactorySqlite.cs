/*
 * Supplies SQLite-specific objects to the shared data-provider layer: opened connections, the SQL
 * builder, the relation SQL builder and the value appender. Opening a connection is retried when
 * SQLite reports the database as locked. The attempts are counted in a per-instance field guarded
 * by a lock object, so all threads using one factory share the same count. The ConnectionString
 * set on the factory is passed unchanged to SQLiteConnection.
 */
using System;
using System.Data.Common;
using System.Linq;
using System.Data.SQLite;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;

namespace PribeNix.Symbiotic.DataProviderSqlite
{
    /// <summary>
    /// This class is used to create sqlite database items.
    /// </summary>
    [CLSCompliant(true)]
    public class DatabaseTypesFactorySqlite : DatabaseTypesFactory
    {
        /// <summary>
        /// Guards m_Retries. Monitor locks are re-entrant, so the recursive retry made inside the
        /// lock can take it again.
        /// </summary>
        private object m_LockObject;
        private System.Int32 m_Retries;

        /// <summary>
    /// Initialze the type factory.
    /// </summary>
    /// <remarks></remarks>
        public DatabaseTypesFactorySqlite() : base()
        {
            m_LockObject = new object();
            this.DatabaseType = DatabaseType.SQLite;

        }

        /// <summary>
    /// Create a connection object.
    /// </summary>
    /// <returns></returns>
    public override System.Data.Common.DbConnection CreateConnection()
        {
            // Declared outside the try so each catch can dispose a connection that was created but
            // failed to open.
            SQLiteConnection conn = null;
            try
            {
                conn = new SQLiteConnection(this.ConnectionString);
                // The connection is returned already open, and the caller owns and disposes it.
                conn.Open();
                lock (m_LockObject)
                {
                    // A successful open resets the shared count, so earlier lock failures do not
                    // count against later calls.
                    m_Retries = 0;
                }

                return conn;
            }
            catch (SQLiteException ex)
            {
                conn?.Dispose();
                // Only the locked-database message is retried, and any other SQLite error is
                // wrapped at once.
                if (ex.Message.Contains("database is locked"))
                {
                    lock (m_LockObject)
                    {

                        m_Retries += 1;
                        // The sleep runs while the lock is held, so other threads failing on this
                        // factory wait behind it. Four locked failures in a row raise the count to
                        // 1, 2, 3 and then 4, which means four open attempts and about two seconds
                        // of sleeping before the exception.
                        System.Threading.Thread.Sleep(500);
                        if (m_Retries > 3)
                        {
                            m_Retries = 0;
                            throw new DatabaseConnectionException("Error creating a connection. retries = 4", ex);
                        }
                        else
                        {
                            return CreateConnection();
                        }
                    }
                }
                else
                {
                    throw new DatabaseConnectionException("Error creating a connection.", ex);
                }
            }
            catch (Exception ex)
            {
                conn?.Dispose();
                // Non-SQLite exceptions are wrapped the same way, without any retry.
                throw new DatabaseConnectionException("Error creating a connection.", ex);
            }
        }

        /// <summary>
    /// Creates a sql builder.
    /// </summary>
    /// <returns></returns>
    public override PribeNix.Symbiotic.DataProvider.ISqlBuilder CreatedSqlBuilder()
        {
            return new SqlBuilderSqlite(this);
        }

        /// <summary>
    /// Create a sqlite sql relation build.
    /// </summary>
    /// <returns></returns>
    public override IRelationSqlBuilder CreateRelationSQLBuilder()
        {
            return new RelationSqlBuilderSqlite(this);
        }

        /// <summary>
    /// Create a sqlite sql appender.
    /// </summary>
    /// <returns></returns>
    public override ISqlValueAppender CreateSqlAppender()
        {
            return new SqlValueAppenderSqlite();
        }
    }
}
