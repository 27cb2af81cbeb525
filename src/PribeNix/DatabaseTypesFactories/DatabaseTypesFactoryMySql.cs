/*
 * Plugs MySQL into the shared DatabaseTypesFactory base through MySqlConnector. The constructor
 * tags the instance as DatabaseType.MySql, and the overrides return an already opened connection
 * and the SQL builders, each builder receiving this factory.
 */
using System;
using System.Data.Common;
using MySqlConnector;
using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;

namespace PribeNix.Symbiotic.DataProviderMySql
{
    /// <summary>
    /// Creates MySQL connections through MySqlConnector, and the SQL builders MySQL uses.
    /// </summary>
    [CLSCompliant(true)]
    public class DatabaseTypesFactoryMySql : DatabaseTypesFactory
    {
        public DatabaseTypesFactoryMySql() : base()
        {
            this.DatabaseType = DatabaseType.MySql;
        }

        public override DbConnection CreateConnection()
        {
            MySqlConnection con = new MySqlConnection(this.ConnectionString);
            // Opened before returning, so a bad ConnectionString throws here rather than later,
            // and the caller receives a live connection to close.
            con.Open();
            return con;
        }

        public override ISqlBuilder CreatedSqlBuilder()
        {
            return new SqlBuilderSqlServer(this);
        }

        public override IRelationSqlBuilder CreateRelationSQLBuilder()
        {
            return new RelationSqlBuilderMySql(this);
        }
    }
}
