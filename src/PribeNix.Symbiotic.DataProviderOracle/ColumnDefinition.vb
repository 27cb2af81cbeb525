' A column as SchemaFactoryOracle's column query reads it.
<System.Diagnostics.DebuggerDisplay("ColumnDefinition: {ColumnName} id={ColumnId} datatype={DataType} pk={IsPrimaryKey} identity={IsIdentityColumn}")>
Public Class ColumnDefinition
    Implements IColumnDefinition

    ''' <summary>
    ''' ColumnId is a plain stored number with no link to a position in any list.
    ''' </summary>
    Public Property ColumnId As Integer Implements IColumnDefinition.ColumnId
    ''' <summary>
    ''' ColumnName is read from the result column "name".
    ''' </summary>
    <DatabaseColumnAttribute("name")>
    Public Property ColumnName As String Implements IColumnDefinition.ColumnName
    ' Columns start included.
    Public Property Include As Boolean = True Implements IColumnDefinition.Include
    Public Property PropertyName As String Implements IColumnDefinition.PropertyName
    ''' <summary>
    ''' DataType is the only field behind ConvertType. After "number" is set, ConvertType reads back
    ''' as "Decimal".
    ''' </summary>
    Public Property DataType As DbType Implements IColumnDefinition.DataType
    ''' <summary>
    ''' IsIdentityColumn and IsPrimaryKey carry no attribute naming a result column.
    ''' </summary>
    Public Property IsIdentityColumn As Boolean Implements IColumnDefinition.IsIdentityColumn
    Public Property IsPrimaryKey As Boolean Implements IColumnDefinition.IsPrimaryKey
    Public Property Template As TemplateInfo Implements IColumnDefinition.Template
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
    Public Property MaxLength As Integer Implements IColumnDefinition.MaxLength
    ''' <summary>
    ''' Precision and Scale are stored without checks, and ConvertType never reads them.
    ''' </summary>
    <DatabaseColumnAttribute("data_precision")>
    Public Property Precision As Integer Implements IColumnDefinition.Precision
    <DatabaseColumnAttribute("data_scale")>
    Public Property Scale As Integer Implements IColumnDefinition.Scale

    ' Oracle's data_type name, as DbType.
    <DatabaseColumnAttribute("user_type_id")>
    Public Property ConvertType As String
        Get
            Return DataType.ToString()
        End Get
        Set(ByVal value As String)
            ' The name is lowered but not trimmed, so a padded name falls to Case Else. A Nothing
            ' value throws at ToLower.
            Select Case value.ToLower()
                Case "varchar2", "nvarchar2", "char", "nchar", "clob", "nclob", "long"
                    DataType = DbType.String
                ' Every "number" becomes Decimal, whatever its precision or scale, because only
                ' the name is matched.
                Case "number"
                    DataType = DbType.Decimal
                ' float and binary_double become Double, and binary_float becomes Single.
                Case "float", "binary_double"
                    DataType = DbType.Double
                Case "binary_float"
                    DataType = DbType.Single
                Case "date"
                    DataType = DbType.DateTime
                ' "long raw" matches as one name with its inner space.
                Case "raw", "long raw", "blob"
                    DataType = DbType.Binary
                ' "timestamp(6) with time zone" starts with "timestamp", so it becomes DateTime,
                ' while a name such as "rowid" becomes Object.
                Case Else
                    ' timestamp(n) and its time zone forms are dates too.
                    DataType = If(value.ToLower().StartsWith("timestamp"), DbType.DateTime, DbType.Object)
            End Select
        End Set
    End Property
End Class
