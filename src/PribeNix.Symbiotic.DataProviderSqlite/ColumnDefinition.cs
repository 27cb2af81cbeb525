using PribeNix.Symbiotic;
using PribeNix.Symbiotic.DataProvider;
using System;
using System.Data;
using System.Diagnostics;


namespace PribeNix.Symbiotic.DataProviderSqlite
{
    [DebuggerDisplay("ColumnDefinition: {m_ColumnName} id={m_ColumnId} datatype={m_DataType} pk={m_IsPrimaryKey} identity={m_IsIdentityColumn}")]
    public class ColumnDefinition: IColumnDefinition
    {
        /// <summary>
        /// Shared by ColumnId and ConvertColumnId, so setting either one changes both.
        /// </summary>
        private int m_ColumnId;
        private string m_ColumnName;
        private string m_PropertyName;
        private IForeignKeyDefinition m_ForeignKey;
        private System.Data.DbType m_DataType;
        private bool m_IsIdentityColumn;
        private bool m_IsPrimaryKey;
        private bool m_Include;
        private TemplateInfo m_Template;
        private bool m_EncryptField;
        private string m_EncryptionConfigKeyName;
        private bool m_DecryptAfterLoad;
        private bool m_IsHashedField;
        private string m_HashedSaltPropertyName;
        private string m_PropertyType;
        private string m_RelationTable;
        private RelationshipType m_RelationshipType;
        private string m_ParentColumnName;
        private string m_ChildColumnName;
        /// <summary>
        /// Keeps the raw pk value as loaded, apart from m_IsPrimaryKey, so IsPrimaryKey can still
        /// be set on its own.
        /// </summary>
        private Int64 m_ConvertPrimaryKey;
        private bool m_IsNullable;
        private int m_MaxLength;
        private int m_Precision;
        private int m_Scale;


        public ColumnDefinition()
        {
            // Columns start included, while every other bool field keeps its default of false.
            m_Include = true;
        }

        public int ColumnId { get => m_ColumnId; set => m_ColumnId = value; }
        [DatabaseColumnAttribute("cid")]
        public Int64 ConvertColumnId { get => m_ColumnId; set => m_ColumnId = checked((int) value); }
        [DatabaseColumnAttribute("name")]
        public string ColumnName { get => m_ColumnName; set => m_ColumnName = value; }
        public bool Include { get => m_Include; set => m_Include = value; }
        public string PropertyName { get => m_PropertyName; set => m_PropertyName = value; }
        public DbType DataType { get => m_DataType; set => m_DataType = value; }
        [DatabaseColumnAttribute("type")]
        public string ConvertType
        {
            get
            {
                // Returns the DbType name, such as String or Int32, and not the declared SQL type
                // text, so reading this after setting nvarchar(50) gives String.
                return m_DataType.ToString();
            }
            set
            {
                // Lowercasing makes the match case-insensitive, so NVARCHAR(50) and nvarchar(50)
                // map the same way.
                string typeName = value.ToLower();
                // These prefix tests run before the exact-name switch, so anything after the
                // prefix is ignored: varchar(255), character(20) and textual all map to String,
                // and any name starting with guid maps to Guid.
                if (typeName.StartsWith("nvarchar"))
                {
                    m_DataType = System.Data.DbType.String;
                }
                else if (typeName.StartsWith("varchar"))
                {
                    m_DataType = System.Data.DbType.String;
                }
                else if (typeName.StartsWith("char"))
                {
                    m_DataType = System.Data.DbType.String;
                }
                else if (typeName.StartsWith("text"))
                {
                    m_DataType = System.Data.DbType.String;
                }
                else if (typeName.StartsWith("guid"))
                {
                    m_DataType = System.Data.DbType.Guid;
                }
                else
                {
                    // A declared size, as in decimal(10,2), is not part of the type's name.
                    switch (typeName.Split('(')[0].Trim())
                    {
                        // Every integer width up to int maps to Int32, and only bigint maps to
                        // Int64.
                        case "integer":
                            m_DataType = System.Data.DbType.Int32;
                            break;
                        case "tinyint":
                            m_DataType = System.Data.DbType.Int32;
                            break;
                        case "smallint":
                            m_DataType = System.Data.DbType.Int32;
                            break;
                        case "int":
                            m_DataType = System.Data.DbType.Int32;
                            break;
                        case "bigint":
                            m_DataType = System.Data.DbType.Int64;
                            break;
                        case "string":
                            m_DataType = System.Data.DbType.String;
                            break;
                        // SQLite allows a column with no declared type, and that empty type string
                        // maps to String.
                        case "":
                            m_DataType = System.Data.DbType.String;
                            break;
                        case "blob":
                            m_DataType = System.Data.DbType.Binary;
                            break;
                        case "datetime":
                            m_DataType = System.Data.DbType.DateTime;
                            break;
                        case "smalldatetime":
                            m_DataType = System.Data.DbType.DateTime;
                            break;
                        case "date":
                            m_DataType = System.Data.DbType.Date;
                            break;
                        case "bit":
                            m_DataType = System.Data.DbType.Boolean;
                            break;
                        case "boolean":
                            m_DataType = System.Data.DbType.Boolean;
                            break;
                        case "float":
                            m_DataType = System.Data.DbType.Double;
                            break;
                        case "real":
                            m_DataType = System.Data.DbType.Double;
                            break;
                        case "double":
                            m_DataType = System.Data.DbType.Double;
                            break;
                        case "numeric":
                            m_DataType = System.Data.DbType.Decimal;
                            break;
                        case "dec":
                            m_DataType = System.Data.DbType.Decimal;
                            break;
                        case "decimal":
                            m_DataType = System.Data.DbType.Decimal;
                            break;
                        default:
                            // Any other name throws ArgumentException that includes the lowercased
                            // type. This covers names with words after them, such as int unsigned,
                            // because only the text before a parenthesis is cut off.
                            throw new ArgumentException("Unknow database type: " + typeName);                        
                    }
                }
            }
        }
  public IForeignKeyDefinition ForeignKey { get => m_ForeignKey; set => m_ForeignKey = value; }
        public bool IsIdentityColumn { get => m_IsIdentityColumn; set => m_IsIdentityColumn = value; }
        [DatabaseColumnAttribute("pk")]
        public Int64 ConvertPrimaryKey
        {
            get
            {
                return m_ConvertPrimaryKey;
            }

            set
            {
                m_ConvertPrimaryKey = value;
                if (value > 0)
                {
                    m_IsPrimaryKey = true;
                }
            }
        }
        /// <summary>
        /// Can be set directly, independent of ConvertPrimaryKey, which only ever turns the flag
        /// on.
        /// </summary>
        public bool IsPrimaryKey { get => m_IsPrimaryKey; set => m_IsPrimaryKey = value; }
        public TemplateInfo Template { get => m_Template; set => m_Template = value; }
        public bool EncryptField { get => m_EncryptField; set => m_EncryptField = value; }
        public string EncryptionConfigKeyName { get => m_EncryptionConfigKeyName; set => m_EncryptionConfigKeyName = value; }
        public bool DecryptAfterLoad { get => m_DecryptAfterLoad; set => m_DecryptAfterLoad = value; }
        public bool IsHashedField { get => m_IsHashedField; set => m_IsHashedField = value; }
        public string HashedSaltPropertyName { get => m_HashedSaltPropertyName; set => m_HashedSaltPropertyName = value; }
        public string PropertyType { get => m_PropertyType; set => m_PropertyType = value; }
        public string RelationTable { get => m_RelationTable; set => m_RelationTable = value; }
        public RelationshipType RelationshipType { get => m_RelationshipType; set => m_RelationshipType = value; }
        /// <summary>
        /// Backed by m_ChildColumnName, while RelationParentColumnName below is backed by
        /// m_ParentColumnName.
        /// </summary>
        public string RelationChildColumnName { get => m_ChildColumnName; set => m_ChildColumnName = value; }
        public string RelationParentColumnName { get => m_ParentColumnName; set => m_ParentColumnName = value; }

        public bool IsNullable { get => m_IsNullable; set => m_IsNullable = value; }
        public int MaxLength { get => m_MaxLength; set => m_MaxLength = value; }
        public int Precision { get => m_Precision; set => m_Precision = value; }
        public int Scale { get => m_Scale; set => m_Scale = value; }
    }
}
