/*
 * Supplies the PostgreSQL pieces for the shared DatabaseTypesFactory through Npgsql. The
 * constructor sets DatabaseType.PostgreSql, and CreateConnection returns an opened
 * NpgsqlConnection. The other overrides return the SQL builder, relation builder, value appender
 * and object mapper. Unlike the builders and mapper, the value appender is created without a
 * reference to the factory.
 */
using System;
using System.Data.Common;
using Npgsql;
using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;

namespace PribeNix.Symbiotic.DataProviderPostgreSql
{
    /// <summary>
    /// A factory class for creating PostgreSQL classes.
    /// </summary>
    [CLSCompliant(true)]
    public class DatabaseTypesFactoryPostgreSql : DatabaseTypesFactory
    {
        public DatabaseTypesFactoryPostgreSql() : base()
        {
            this.DatabaseType = DatabaseType.PostgreSql;
        }

        public override DbConnection CreateConnection()
        {
            NpgsqlConnection con = new NpgsqlConnection(this.ConnectionString);
            // Opened before returning, so errors appear in this call and the caller holds a live
            // connection.
            con.Open();
            return con;
        }

        public override ISqlBuilder CreatedSqlBuilder()
        {
            return new SqlBuilderPostgresSql(this);
        }

        public override IRelationSqlBuilder CreateRelationSQLBuilder()
        {
            return new RelationSqlBuilderPostgreSql(this);
        }

        public override ISqlValueAppender CreateSqlAppender()
        {
            return new SqlValueAppenderPostgreSql();
        }

        public override IObjectDatabaseMapper CreateObjectDatabaseMapper()
        {
            // The general ObjectDatabaseMapper is used, not a PostgreSQL-specific class; it
            // receives this factory instead.
            return new ObjectDatabaseMapper(this);
        }
    }
}
