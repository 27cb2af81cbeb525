''' <summary>
''' A column read from a database schema, with the settings the code generator gives it.
''' </summary>
Public Interface IColumnDefinition
    Property ColumnId As Integer
    Property ColumnName As String
    Property Include As Boolean
    Property PropertyName As String
    ''' <summary>
    ''' DataType holds a DbType, the same kind of value PropertyTypeToDatabaseType returns for a
    ''' mapped property.
    ''' </summary>
    Property DataType As DbType
    Property IsIdentityColumn As Boolean
    Property IsPrimaryKey As Boolean
    ''' <summary>
    ''' Template is a TemplateInfo, the same type ITableDefinition uses for ObjectTemplate and
    ''' ImplementsTemplates.
    ''' </summary>
    Property Template As TemplateInfo
    Property EncryptField As Boolean
    Property EncryptionConfigKeyName As String
    Property DecryptAfterLoad As Boolean
    Property IsHashedField As Boolean
    Property HashedSaltPropertyName As String
    ''' <summary>
    ''' The property's type as text for the generated code, unlike DataType, which holds the
    ''' column's DbType.
    ''' </summary>
    Property PropertyType As String
    Property RelationTable As String
    Property RelationshipType As RelationshipType
    Property RelationChildColumnName As String
    Property RelationParentColumnName As String
    Property IsNullable As Boolean
    Property MaxLength As Integer
    Property Precision As Integer
    Property Scale As Integer
End Interface
