/*
 * Reads an SQLite database's schema into TableDefinition and ColumnDefinition objects through a
 * privately held DatabaseTypesFactorySqlite. SetConnectionString must be called first, because
 * every query here runs through that factory. ObtainTables lists the tables from sqlite_master and
 * then calls ObtainColumns once per table, so a database with N tables costs N + 1 queries.
 * Results are copied into lists of the interface types because IList<T> is invariant: an
 * IList<TableDefinition> cannot be returned as an IList<ITableDefinition>.
 */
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
        /// <summary>
        /// Created in the constructor; it is the only factory used for queries in this class, and
        /// it holds the connection string.
        /// </summary>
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
            ISqlQuery query;
            // The type filter is bound as a parameter with the value table, which leaves out
            // indexes, views and triggers. SQLite's own sqlite_sequence table can still appear in
            // the result.
            query = m_DBTypesFactory.CreateSqlQuery(@"SELECT * FROM sqlite_master WHERE type = @table", "SchemaFactorySqlite.ObtainTables");
            query.CreateAndAddParameter(m_DBTypesFactory, DbType.String, "table", "table");

            IList<TableDefinition> tables = m_DBTypesFactory.CreateObjectLoader().ObtainItems<TableDefinition>(this.m_DBTypesFactory, query);            
            for (int i = 0; i <= tables.Count - 1;i++)
            {
                ITableDefinition table = tables[i];
                IList<IColumnDefinition> columns = this.ObtainColumns(table);
                // Columns on each TableDefinition stays null until this assignment.
                table.Columns = columns;
            }

            List<ITableDefinition> result = new List<ITableDefinition>();
            result.AddRange(tables);
            return result;
        }

        /// <summary>
        /// Loads all the columns in the table.
        /// </summary>
        /// <param name="table"></param>
        /// <returns></returns>
        public IList<IColumnDefinition> ObtainColumns(ITableDefinition table)
        {
            ISqlQuery query;
            // The table name is embedded as a double-quoted identifier with any inner quotes
            // doubled, so my"tab becomes "my""tab". A null name is treated as empty.
            query = m_DBTypesFactory.CreateSqlQuery(" PRAGMA table_info(\"" + (table.Name ?? string.Empty).Replace("\"", "\"\"") + "\")", "SchemaFactorySqlite.ObtainColumns");
            
            IList<ColumnDefinition> columns = m_DBTypesFactory.CreateObjectLoader().ObtainItems<ColumnDefinition>(this.m_DBTypesFactory, query);                        

            List<IColumnDefinition> result = new List<IColumnDefinition>();
            // Copying into a List<IColumnDefinition> is needed because IList<ColumnDefinition>
            // cannot be returned as IList<IColumnDefinition>.
            result.AddRange(columns);
            return result;
        }

        /// <summary>
        /// Loads all the foreign keys in the database.
        /// </summary>
        /// <returns></returns>
        public IList<IForeignKeyDefinition> ObtainForeignKeys()
        {
            IList<ForeignKeyDefinition> foreignKeys = new List<ForeignKeyDefinition>();

            List<IForeignKeyDefinition> result = new List<IForeignKeyDefinition>();
            result.AddRange(foreignKeys);

            return result;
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
            // Returns a new factory rather than m_DBTypesFactory, so it does not receive the
            // connection string given to SetConnectionString.
            return new DatabaseTypesFactorySqlite();
        }
    }
}
