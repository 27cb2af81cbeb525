' A column as SchemaFactoryMySql's column query reads it.
<System.Diagnostics.DebuggerDisplay("ColumnDefinition: {ColumnName} id={ColumnId} datatype={DataType} pk={IsPrimaryKey} identity={IsIdentityColumn}")>
Public Class ColumnDefinition
    Implements IColumnDefinition

    ''' <summary>
    ''' ColumnId is a plain stored number with no link to a position in the Columns list.
    ''' </summary>
    Public Property ColumnId As Integer Implements IColumnDefinition.ColumnId
    ''' <summary>
    ''' ColumnName is read from the result column called "name".
    ''' </summary>
    <DatabaseColumnAttribute("name")>
    Public Property ColumnName As String Implements IColumnDefinition.ColumnName
    ' Columns start included.
    Public Property Include As Boolean = True Implements IColumnDefinition.Include
    Public Property PropertyName As String Implements IColumnDefinition.PropertyName
    ''' <summary>
    ''' DataType is the only field behind ConvertType. After "int" is set, ConvertType reads back as
    ''' "Int32".
    ''' </summary>
    Public Property DataType As DbType Implements IColumnDefinition.DataType
    ''' <summary>
    ''' IsIdentityColumn and IsPrimaryKey carry no attribute. They are filled through ConvertExtra
    ''' and ConvertColumnKey, so whichever of a direct set or a converter runs last decides the
    ''' value.
    ''' </summary>
    Public Property IsIdentityColumn As Boolean Implements IColumnDefinition.IsIdentityColumn
    Public Property IsPrimaryKey As Boolean Implements IColumnDefinition.IsPrimaryKey
    Public Property Template As TemplateInfo Implements IColumnDefinition.Template
    ''' <summary>
    ''' The encryption and hash settings are independent stores with no cross-checks.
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
    ''' MaxLength, Precision and Scale accept any integer without a range check.
    ''' </summary>
    Public Property MaxLength As Integer Implements IColumnDefinition.MaxLength
    Public Property Precision As Integer Implements IColumnDefinition.Precision
    Public Property Scale As Integer Implements IColumnDefinition.Scale

    ' MySQL's data_type name, as DbType.
    <DatabaseColumnAttribute("data_type")>
    Public Property ConvertType As String
        Get
            Return DataType.ToString()
        End Get
        Set(ByVal value As String)
            ' The name is lowered but not trimmed, so "INT" matches while " int" with a space
            ' falls to Case Else. A Nothing value throws at ToLower.
            Select Case value.ToLower()
                Case "int", "integer", "mediumint"
                    DataType = DbType.Int32
                ' tinyint becomes Byte, while smallint and year become Int16. bit becomes Boolean
                ' below.
                Case "tinyint"
                    DataType = DbType.Byte
                Case "smallint", "year"
                    DataType = DbType.Int16
                Case "bigint"
                    DataType = DbType.Int64
                Case "decimal", "numeric"
                    DataType = DbType.Decimal
                Case "float"
                    DataType = DbType.Single
                Case "double"
                    DataType = DbType.Double
                Case "bit"
                    DataType = DbType.Boolean
                ' enum, set and json are read as plain String.
                Case "char", "varchar", "tinytext", "text", "mediumtext", "longtext", "enum", "set", "json"
                    DataType = DbType.String
                Case "date", "datetime", "timestamp"
                    DataType = DbType.DateTime
                Case "time"
                    DataType = DbType.Time
                Case "binary", "varbinary", "tinyblob", "blob", "mediumblob", "longblob"
                    DataType = DbType.Binary
                ' Any unlisted name, such as "geometry", sets Object and overwrites any earlier
                ' DataType.
                Case Else
                    DataType = DbType.Object
            End Select
        End Set
    End Property

    ' column_key is PRI for a primary key column.
    <DatabaseColumnAttribute("column_key")>
    Public Property ConvertColumnKey As String
        Get
            ' The getter rebuilds the text from the flag, so a set value such as "UNI" or "MUL"
            ' reads back as an empty string.
            Return If(IsPrimaryKey, "PRI", String.Empty)
        End Get
        Set(ByVal value As String)
            ' VB's = treats Nothing as equal to an empty string, so Nothing gives False here
            ' instead of throwing.
            IsPrimaryKey = (value = "PRI")
        End Set
    End Property

    ' extra holds auto_increment for an identity column.
    <DatabaseColumnAttribute("extra")>
    Public Property ConvertExtra As String
        Get
            ' Only "auto_increment" is returned; any other text in the set value is lost.
            Return If(IsIdentityColumn, "auto_increment", String.Empty)
        End Get
        Set(ByVal value As String)
            ' Contains is an ordinal substring test. Extra text around "auto_increment" still sets
            ' True, while "AUTO_INCREMENT" gives False, and Nothing throws here.
            IsIdentityColumn = value.Contains("auto_increment")
        End Set
    End Property
End Class
