using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq.Expressions;

namespace PribeNix.Symbiotic.DataProviderSqlite
{
    public class SchemaFactorySqlite : ISchemaFactory
    {
        private IDatabaseTypesFactory m_DBTypesFactory;
        public SchemaFactorySqlite() : base()
        {
            m_DBTypesFactory = new DatabaseTypesFactorySqlite();
        }

        public void SetConnectionString(string connectionString)
        {
            m_DBTypesFactory.ConnectionString = connectionString;
        }

        /// <summary>
        /// Loads all the tables in the database.
        /// </summary>
        /// <returns></returns>
        public IList<ITableDefinition> ObtainTables()
        {
            ISqlQuery mQuery;
            mQuery = m_DBTypesFactory.CreateSqlQuery(@"SELECT * FROM sqlite_master WHERE type = @table", "SchemaFactorySqlite.ObtainTables");
            mQuery.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "table", "table");

            IList<TableDefinition> ret = m_DBTypesFactory.CreateObjectLoader().ObtainItems<TableDefinition>(this.m_DBTypesFactory, mQuery);            
            for (int i = 0; i <= ret.Count - 1;i++)
            {
                ITableDefinition table = ret[i];
                IList<IColumnDefinition> columns = this.ObtainColumns(table);
                table.Columns = columns;
            }

            List<ITableDefinition> ret2 = new List<ITableDefinition>();
            ret2.AddRange(ret);
            return ret2;
        }

        /// <summary>
        /// Loads all the columns in the table.
        /// </summary>
        /// <param name="table"></param>
        /// <returns></returns>
        public IList<IColumnDefinition> ObtainColumns(ITableDefinition table)
        {
            ISqlQuery mQuery;
            mQuery = m_DBTypesFactory.CreateSqlQuery(" PRAGMA table_info(\"" + (table.Name ?? string.Empty).Replace("\"", "\"\"") + "\")", "SchemaFactorySqlite.ObtainColumns");
            
            IList<ColumnDefinition> ret = m_DBTypesFactory.CreateObjectLoader().ObtainItems<ColumnDefinition>(this.m_DBTypesFactory, mQuery);                        

            List<IColumnDefinition> ret2 = new List<IColumnDefinition>();
            ret2.AddRange(ret);
            return ret2;
        }

        /// <summary>
        /// Loads all the foreign keys in the database.
        /// </summary>
        /// <returns></returns>
        public IList<IForeignKeyDefinition> ObtainForeignKeys()
        {
            IList<ForeignKeyDefinition> ret = new List<ForeignKeyDefinition>();

            List<IForeignKeyDefinition> ret2 = new List<IForeignKeyDefinition>();
            ret2.AddRange(ret);

            return ret2;
        }

        /// <summary>
        /// Creates a blank column definition.
        /// </summary>
        /// <returns></returns>
        public IColumnDefinition CreateColumnDefinition()
        {
            return new ColumnDefinition();
        }

        /// <summary>
        /// Creates a blank table definition.
        /// </summary>
        /// <returns></returns>
        public ITableDefinition CreateTableDefinition()
        {
            return new TableDefinition();
        }

        public string SupportedDatabaseTypeName => "Sqlite";

        public DatabaseType DatabaseType => DatabaseType.SQLite;

        /// <summary>
        /// Returns a database types factory.
        /// </summary>
        /// <returns></returns>
        public IDatabaseTypesFactory ObtainDatabaseTypesFactory()
        {
            return new DatabaseTypesFactorySqlite();
        }
    }
}
