/*
 * Provides SQL Server support through System.Data.SqlClient. The constructor sets
 * DatabaseType.MSSqlServer and makes DateTime2 the default date-time type. CreateConnection
 * returns an opened SqlConnection, and the builder overrides pass this factory along.
 */
using System;
using System.Data.Common;
using System.Data.SqlClient;
using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;

namespace PribeNix.Symbiotic.DataProviderSqlServer
{
    /// <summary>
    /// Creates the SQL Server connection and SQL builders for the loaded classes.
    /// </summary>
    [CLSCompliant(true)]
    public class DatabaseTypesFactorySqlServer : DatabaseTypesFactory
    {
        public DatabaseTypesFactorySqlServer() : base()
        {
            this.DatabaseType = DatabaseType.MSSqlServer;
            // SQLServer 2008 uses the DateTime2 structure
            this.DefaultDateTimeType = DateTimeType.DateTime2;
        }

        public override DbConnection CreateConnection()
        {
            SqlConnection con = new SqlConnection(this.ConnectionString);
            // Opened before returning, so connection failures throw here and callers receive a
            // live connection.
            con.Open();
            return con;
        }

        public override ISqlBuilder CreatedSqlBuilder()
        {
            return new SqlBuilderSqlServer(this);
        }

        public override IRelationSqlBuilder CreateRelationSQLBuilder()
        {
            // The relation builder gets its SQL builder from CreatedSqlBuilder, which makes a
            // fresh SqlBuilderSqlServer on every call, so it is not shared with other callers.
            return new RelationSqlBuilderSqlServer(this, CreatedSqlBuilder());
        }
    }
}
