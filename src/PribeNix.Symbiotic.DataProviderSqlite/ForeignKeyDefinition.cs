/*
 * Holds one foreign-key relation between a parent table and a referenced table, identified by ids
 * and names. The only logic is in ConstraintId, which derives a default constraint name from the
 * id; every other member just stores its value.
 */
using PribeNix.Symbiotic.DataProvider;
using System;
using System.Diagnostics;

namespace PribeNix.Symbiotic.DataProviderSqlite
{
    [DebuggerDisplay("ForeignKeyDefinition: {m_ParentTableName} pid={m_ParentTableId} pci={m_ParentColumnId} rt={m_ReferenceTableName} rti={m_ReferenceTableId} rci={m_ReferenceColumnId}")]
    public class ForeignKeyDefinition: IForeignKeyDefinition
    {
        private Int32 m_ConstraintId;
        private string m_ConstraintName;
        private Int32 m_ParentColumnId;
        private Int32 m_ParentTableId;
        private string m_ParentTableName;
        private Int32 m_ReferenceColumnId;
        private Int32 m_ReferenceTableId;
        private string m_ReferenceTableName;
        private string m_ParentColumnName;
        private string m_ChildColumnName;

        public string ConstraintName { get => m_ConstraintName; set => m_ConstraintName = value; }
        [DatabaseColumnAttribute("constraint_object_id")]
        public int ConstraintId
        {
            get
            {
                return m_ConstraintId;
            }
            set
            {
                // Setting the id always overwrites ConstraintName: an id of 7 gives
                // FK_Relation_ID_7. A custom name must therefore be assigned after the id.
                m_ConstraintId = value;
                m_ConstraintName = "FK_Relation_ID_" + m_ConstraintId.ToString();
            }
        }
        public Int32 ParentColumnId { get => m_ParentColumnId; set => m_ParentColumnId = value; }
        public Int32 ParentTableId { get => m_ParentTableId; set => m_ParentTableId = value; }
        public string ParentTableName { get => m_ParentTableName; set => m_ParentTableName = value; }
        public Int32 ReferenceColumnId { get => m_ReferenceColumnId; set => m_ReferenceColumnId = value; }
        public Int32 ReferenceTableId { get => m_ReferenceTableId; set => m_ReferenceTableId = value; }
        public string ReferenceTableName { get => m_ReferenceTableName; set => m_ReferenceTableName = value; }
        /// <summary>
        /// The Relation* names are backed by m_ChildColumnName and m_ParentColumnName, the same
        /// pairing ColumnDefinition uses.
        /// </summary>
        public string RelationChildColumnName { get => m_ChildColumnName; set => m_ChildColumnName = value; }
        public string RelationParentColumnName { get => m_ParentColumnName; set => m_ParentColumnName = value; }

        /// <summary>
        /// Leaves every field at its default, so ids are 0 and ConstraintName is null until
        /// ConstraintId is set.
        /// </summary>
        public ForeignKeyDefinition()
        {

        }
    }
}
