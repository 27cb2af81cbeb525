' A column as SchemaFactoryDB2's column query reads it.
<System.Diagnostics.DebuggerDisplay("ColumnDefinition: {ColumnName} id={ColumnId} datatype={DataType} pk={IsPrimaryKey} identity={IsIdentityColumn}")>
Public Class ColumnDefinition
    Implements IColumnDefinition

    ''' <summary>
    ''' ColumnId is a plain stored number; nothing in this class ties it to a position in a table's
    ''' Columns list.
    ''' </summary>
    Public Property ColumnId As Integer Implements IColumnDefinition.ColumnId
    Public Property ColumnName As String Implements IColumnDefinition.ColumnName
    ' Columns start included.
    Public Property Include As Boolean = True Implements IColumnDefinition.Include
    Public Property PropertyName As String Implements IColumnDefinition.PropertyName
    ''' <summary>
    ''' DataType is the only field behind ConvertType. The ConvertType setter writes here, and its
    ''' getter returns the DbType name. Setting "INTEGER " and reading ConvertType back gives
    ''' "Int32", not the DB2 name.
    ''' </summary>
    Public Property DataType As DbType Implements IColumnDefinition.DataType
    ''' <summary>
    ''' IsIdentityColumn, Precision, Scale and ConvertType carry a DatabaseColumnAttribute that
    ''' names the result column each one is read from; the other properties carry none.
    ''' </summary>
    <DatabaseColumnAttribute("Is_Identity")>
    Public Property IsIdentityColumn As Boolean Implements IColumnDefinition.IsIdentityColumn
    Public Property IsPrimaryKey As Boolean Implements IColumnDefinition.IsPrimaryKey
    Public Property Template As TemplateInfo Implements IColumnDefinition.Template
    ''' <summary>
    ''' The encryption and hash settings are independent stores. A column can be marked encrypted
    ''' with no key name, or hashed with no salt property name.
    ''' </summary>
    Public Property EncryptField As Boolean Implements IColumnDefinition.EncryptField
    Public Property EncryptionConfigKeyName As String Implements IColumnDefinition.EncryptionConfigKeyName
    Public Property DecryptAfterLoad As Boolean Implements IColumnDefinition.DecryptAfterLoad
    Public Property IsHashedField As Boolean Implements IColumnDefinition.IsHashedField
    Public Property HashedSaltPropertyName As String Implements IColumnDefinition.HashedSaltPropertyName
    Public Property PropertyType As String Implements IColumnDefinition.PropertyType
    Public Property RelationTable As String Implements IColumnDefinition.RelationTable
    Public Property RelationshipType As RelationshipType Implements IColumnDefinition.RelationshipType
    Public Property RelationChildColumnName As String Implements IColumnDefinition.RelationChildColumnName
    Public Property RelationParentColumnName As String Implements IColumnDefinition.RelationParentColumnName
    Public Property IsNullable As Boolean Implements IColumnDefinition.IsNullable
    ''' <summary>
    ''' MaxLength, Precision and Scale accept any integer with no range check.
    ''' </summary>
    Public Property MaxLength As Integer Implements IColumnDefinition.MaxLength
    <DatabaseColumnAttribute("data_precision")>
    Public Property Precision As Integer Implements IColumnDefinition.Precision
    <DatabaseColumnAttribute("data_scale")>
    Public Property Scale As Integer Implements IColumnDefinition.Scale

    ' DB2's coltype, a name padded to eight characters, as DbType.
    <DatabaseColumnAttribute("user_type_id")>
    Public Property ConvertType As String
        Get
            Return DataType.ToString()
        End Get
        Set(ByVal value As String)
            ' Trim strips the padding and ToLower makes the match ignore case, so "INTEGER "
            ' becomes "integer" and maps to Int32. A Nothing value throws at Trim.
            Select Case value.Trim().ToLower()
                Case "integer"
                    DataType = DbType.Int32
                Case "smallint"
                    DataType = DbType.Int16
                Case "bigint"
                    DataType = DbType.Int64
                Case "decimal", "decfloat"
                    DataType = DbType.Decimal
                Case "real"
                    DataType = DbType.Single
                Case "double", "float"
                    DataType = DbType.Double
                ' The names are matched in their eight-character coltype forms, such as "vargraph"
                ' and "longvarg". A longer spelling such as "vargraphic" falls to Case Else.
                Case "char", "varchar", "longvar", "clob", "graphic", "vargraph", "longvarg", "dbclob"
                    DataType = DbType.String
                Case "blob", "binary", "varbin"
                    DataType = DbType.Binary
                ' "timestmp" is matched in its shortened form. Date and timestamp both become
                ' DateTime, while time keeps DbType.Time.
                Case "date", "timestmp"
                    DataType = DbType.DateTime
                Case "time"
                    DataType = DbType.Time
                Case "boolean"
                    DataType = DbType.Boolean
                Case "xml"
                    DataType = DbType.Xml
                ' Any unlisted name sets Object rather than keeping the earlier DataType, so every
                ' call to the setter overwrites DataType.
                Case Else
                    DataType = DbType.Object
            End Select
        End Set
    End Property
End Class
