' A column as SchemaFactoryOracle's column query reads it.
<System.Diagnostics.DebuggerDisplay("ColumnDefinition: {m_ColumnName} id={m_ColumnId} datatype={m_DataType} pk={m_IsPrimaryKey} identity={m_IsIdentityColumn}")>
Public Class ColumnDefinition
    Implements IColumnDefinition

    Private m_ColumnId As Integer
    Private m_ColumnName As String
    Private m_Include As Boolean = True
    Private m_PropertyName As String
    Private m_DataType As System.Data.DbType
    Private m_IsIdentityColumn As Boolean
    Private m_IsPrimaryKey As Boolean
    Private m_Template As TemplateInfo
    Private m_EncryptField As Boolean
    Private m_EncryptionConfigKeyName As String
    Private m_DecryptAfterLoad As Boolean
    Private m_IsHashedField As Boolean
    Private m_HashedSaltPropertyName As String
    Private m_PropertyType As String
    Private m_RelationTable As String
    Private m_RelationshipType As RelationshipType
    Private m_RelationChildColumnName As String
    Private m_RelationParentColumnName As String
    Private m_IsNullable As Boolean
    Private m_MaxLength As Integer
    Private m_Precision As Integer
    Private m_Scale As Integer

    Public Property ColumnId As Integer Implements IColumnDefinition.ColumnId
        Get
            Return m_ColumnId
        End Get
        Set(ByVal value As Integer)
            m_ColumnId = value
        End Set
    End Property

    <DatabaseColumnAttribute("name")>
    Public Property ColumnName As String Implements IColumnDefinition.ColumnName
        Get
            Return m_ColumnName
        End Get
        Set(ByVal value As String)
            m_ColumnName = value
        End Set
    End Property

    Public Property Include As Boolean Implements IColumnDefinition.Include
        Get
            Return m_Include
        End Get
        Set(ByVal value As Boolean)
            m_Include = value
        End Set
    End Property

    Public Property PropertyName As String Implements IColumnDefinition.PropertyName
        Get
            Return m_PropertyName
        End Get
        Set(ByVal value As String)
            m_PropertyName = value
        End Set
    End Property

    Public Property DataType As System.Data.DbType Implements IColumnDefinition.DataType
        Get
            Return m_DataType
        End Get
        Set(ByVal value As System.Data.DbType)
            m_DataType = value
        End Set
    End Property

    Public Property IsIdentityColumn As Boolean Implements IColumnDefinition.IsIdentityColumn
        Get
            Return m_IsIdentityColumn
        End Get
        Set(ByVal value As Boolean)
            m_IsIdentityColumn = value
        End Set
    End Property

    Public Property IsPrimaryKey As Boolean Implements IColumnDefinition.IsPrimaryKey
        Get
            Return m_IsPrimaryKey
        End Get
        Set(ByVal value As Boolean)
            m_IsPrimaryKey = value
        End Set
    End Property

    Public Property Template As TemplateInfo Implements IColumnDefinition.Template
        Get
            Return m_Template
        End Get
        Set(ByVal value As TemplateInfo)
            m_Template = value
        End Set
    End Property

    Public Property EncryptField As Boolean Implements IColumnDefinition.EncryptField
        Get
            Return m_EncryptField
        End Get
        Set(ByVal value As Boolean)
            m_EncryptField = value
        End Set
    End Property

    Public Property EncryptionConfigKeyName As String Implements IColumnDefinition.EncryptionConfigKeyName
        Get
            Return m_EncryptionConfigKeyName
        End Get
        Set(ByVal value As String)
            m_EncryptionConfigKeyName = value
        End Set
    End Property

    Public Property DecryptAfterLoad As Boolean Implements IColumnDefinition.DecryptAfterLoad
        Get
            Return m_DecryptAfterLoad
        End Get
        Set(ByVal value As Boolean)
            m_DecryptAfterLoad = value
        End Set
    End Property

    Public Property IsHashedField As Boolean Implements IColumnDefinition.IsHashedField
        Get
            Return m_IsHashedField
        End Get
        Set(ByVal value As Boolean)
            m_IsHashedField = value
        End Set
    End Property

    Public Property HashedSaltPropertyName As String Implements IColumnDefinition.HashedSaltPropertyName
        Get
            Return m_HashedSaltPropertyName
        End Get
        Set(ByVal value As String)
            m_HashedSaltPropertyName = value
        End Set
    End Property

    Public Property PropertyType As String Implements IColumnDefinition.PropertyType
        Get
            Return m_PropertyType
        End Get
        Set(ByVal value As String)
            m_PropertyType = value
        End Set
    End Property

    Public Property RelationTable As String Implements IColumnDefinition.RelationTable
        Get
            Return m_RelationTable
        End Get
        Set(ByVal value As String)
            m_RelationTable = value
        End Set
    End Property

    Public Property RelationshipType As RelationshipType Implements IColumnDefinition.RelationshipType
        Get
            Return m_RelationshipType
        End Get
        Set(ByVal value As RelationshipType)
            m_RelationshipType = value
        End Set
    End Property

    Public Property RelationChildColumnName As String Implements IColumnDefinition.RelationChildColumnName
        Get
            Return m_RelationChildColumnName
        End Get
        Set(ByVal value As String)
            m_RelationChildColumnName = value
        End Set
    End Property

    Public Property RelationParentColumnName As String Implements IColumnDefinition.RelationParentColumnName
        Get
            Return m_RelationParentColumnName
        End Get
        Set(ByVal value As String)
            m_RelationParentColumnName = value
        End Set
    End Property

    Public Property IsNullable As Boolean Implements IColumnDefinition.IsNullable
        Get
            Return m_IsNullable
        End Get
        Set(ByVal value As Boolean)
            m_IsNullable = value
        End Set
    End Property

    Public Property MaxLength As Integer Implements IColumnDefinition.MaxLength
        Get
            Return m_MaxLength
        End Get
        Set(ByVal value As Integer)
            m_MaxLength = value
        End Set
    End Property

    <DatabaseColumnAttribute("data_precision")>
    Public Property Precision As Integer Implements IColumnDefinition.Precision
        Get
            Return m_Precision
        End Get
        Set(ByVal value As Integer)
            m_Precision = value
        End Set
    End Property

    <DatabaseColumnAttribute("data_scale")>
    Public Property Scale As Integer Implements IColumnDefinition.Scale
        Get
            Return m_Scale
        End Get
        Set(ByVal value As Integer)
            m_Scale = value
        End Set
    End Property

    ' Oracle's data_type name, as DbType.
    <DatabaseColumnAttribute("user_type_id")>
    Public Property ConvertType As String
        Get
            Return m_DataType.ToString()
        End Get
        Set(ByVal value As String)
            Select Case value.ToLower()
                Case "varchar2", "nvarchar2", "char", "nchar", "clob", "nclob", "long"
                    m_DataType = DbType.String
                Case "number"
                    m_DataType = DbType.Decimal
                Case "float", "binary_double"
                    m_DataType = DbType.Double
                Case "binary_float"
                    m_DataType = DbType.Single
                Case "date"
                    m_DataType = DbType.DateTime
                Case "raw", "long raw", "blob"
                    m_DataType = DbType.Binary
                Case Else
                    ' timestamp(n) and its time zone forms are dates too.
                    m_DataType = If(value.ToLower().StartsWith("timestamp"), DbType.DateTime, DbType.Object)
            End Select
        End Set
    End Property
End Class
