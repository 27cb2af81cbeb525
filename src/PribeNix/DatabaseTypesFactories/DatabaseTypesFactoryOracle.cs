/*
 * Oracle variant of the shared DatabaseTypesFactory, using System.Data.OracleClient. It tags
 * itself as DatabaseType.Oracle, returns opened connections, and builds the Oracle SQL and
 * relation builders, each given this factory. It also overrides the database parameter character.
 */
using System;
using System.Data.Common;
using System.Data.OracleClient;
using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;

namespace PribeNix.Symbiotic.DataProviderOracle
{
    /// <summary>
    /// Creates Oracle connections through System.Data.OracleClient, and the Oracle SQL builders.
    /// </summary>
    [CLSCompliant(true)]
    public class DatabaseTypesFactoryOracle : DatabaseTypesFactory
    {
        public DatabaseTypesFactoryOracle() : base()
        {
            // Set in the constructor, so the type is known before any connection or builder is
            // requested.
            this.DatabaseType = DatabaseType.Oracle;
        }

        public override DbConnection CreateConnection()
        {
            OracleConnection con = new OracleConnection(this.ConnectionString);
            // Opening here makes connection failures surface in CreateConnection itself, and the
            // caller owns the open connection.
            con.Open();
            return con;
        }

        public override ISqlBuilder CreatedSqlBuilder()
        {
            return new SqlBuilderOracle(this);
        }

        public override IRelationSqlBuilder CreateRelationSQLBuilder()
        {
            return new RelationSqlBuilderOracle(this);
        }

        // Oracle marks parameters with a colon.
        public override string ObtainDatabaseParameterCharacter()
        {
            return ":";
        }
    }
}
