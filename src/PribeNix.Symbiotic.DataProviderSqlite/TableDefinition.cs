/*
 * Holds one table's schema as loaded from SQLite, together with generation settings such as
 * Include, the object name and templates. SchemaFactorySqlite.ObtainTables loads the table row
 * first and then assigns its Columns.
 */
using PribeNix.Symbiotic.DataProvider;
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace PribeNix.Symbiotic.DataProviderSqlite
{
    [DebuggerDisplay("TableDefinition: {m_Id} {m_Name} {m_ObjectName}")]
    public class TableDefinition : ITableDefinition
    {

        private Int32 m_Id;
        private string m_Name;
        private string m_ObjectName;
        private IList<IColumnDefinition> m_Columns;
        private bool m_Include;
        private TemplateInfo m_Template;
        private IList<TemplateInfo> m_ImplementsTemplates;
        private IList<IForeignKeyDefinition> m_Relations;

        public TableDefinition()
        {
            // The template and relation lists start empty, but Columns stays null until it is
            // assigned. Include starts false, unlike ColumnDefinition, where it starts true.
            m_ImplementsTemplates = new List<TemplateInfo>();
            m_Relations = new List<IForeignKeyDefinition>();
        }

        public bool Include { get => m_Include; set => m_Include = value; }
        public int Id { get => m_Id; set => m_Id = value; }
        public string Name { get => m_Name; set => m_Name = value; }
        public string ObjectName { get => m_ObjectName; set => m_ObjectName = value; }
        /// <summary>
        /// Each setter replaces the list reference, so a caller can assign null or a list it shares
        /// with other code.
        /// </summary>
        public IList<IColumnDefinition> Columns { get => m_Columns; set => m_Columns = value; }
        public TemplateInfo ObjectTemplate { get => m_Template; set => m_Template = value; }
        public IList<TemplateInfo> ImplementsTemplates { get => m_ImplementsTemplates; set => m_ImplementsTemplates = value; }
        public IList<IForeignKeyDefinition> Relations { get => m_Relations; set => m_Relations = value; }
    }
}
