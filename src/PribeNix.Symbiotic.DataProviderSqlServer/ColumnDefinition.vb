Option Strict On


<System.Diagnostics.DebuggerDisplay("ColumnDefinition: {m_ColumnName} id={m_ColumnId} datatype={m_DataType} pk={m_IsPrimaryKey} identity={m_IsIdentityColumn}")> _
Public Class ColumnDefinition
    Implements IColumnDefinition

    Private m_ColumnId As Integer
    Private m_ColumnName As String
    Private m_PropertyName As String
    Private m_ForeignKey As IForeignKeyDefinition
    Private m_DataType As System.Data.DbType

    Private m_IsIdentityColumn As Boolean
    Private m_IsPrimaryKey As Boolean
    ''' <summary>
    ''' Columns start included, unlike TableDefinition, whose Include starts False. A column is
    ''' dropped only when Include is cleared explicitly.
    ''' </summary>
    Private m_Include As Boolean = True
    Private m_Template As TemplateInfo
    Private m_EncryptField As Boolean
    Private m_EncryptionConfigKeyName As String
    Private m_DecryptAfterLoad As Boolean
    Private m_IsHashedField As Boolean
    Private m_HashedSaltPropertyName As String

    Private m_PropertyType As String
    Private m_RelationTable As String
    Private m_RelationshipType As RelationshipType
    Private m_ParentColumnName As String
    Private m_ChildColumnName As String
    Private m_IsNullable As Boolean

    ' Marks the string size limit for a table's primary key
    Private m_MaxLength As Integer
    ' Specifies the maximum number of decimal digits that can be stored in a column. Applies to numeric data types.
    Private m_Precision As Integer
    ' Specifies the maximum number of digits to the right of the decimal point in a number. Applies to numeric data types.
    Private m_Scale As Integer


    ''' <summary>
    ''' ColumnId is only a stored number; nothing here ties it to a position in the table's
    ''' Columns list.
    ''' </summary>
    Public Property ColumnId As Integer Implements IColumnDefinition.ColumnId
        Get
            Return m_ColumnId
        End Get
        Set(ByVal Value As Integer)
            m_ColumnId = Value
        End Set
    End Property


    <DatabaseColumnAttribute("name")> _
    Public Property ColumnName As String Implements IColumnDefinition.ColumnName
        Get
            Return m_ColumnName
        End Get
        Set(ByVal Value As String)
            m_ColumnName = Value
        End Set
    End Property

    Public Property Include As Boolean Implements IColumnDefinition.Include
        Get
            Return m_Include
        End Get
        Set(ByVal Value As Boolean)
            m_Include = Value
        End Set
    End Property

    Public Property PropertyName As String Implements IColumnDefinition.PropertyName
        Get
            Return m_PropertyName
        End Get
        Set(ByVal Value As String)
            m_PropertyName = Value
        End Set
    End Property

    ''' <summary>
    ''' DataType shares its field with ConvertType, so setting either one overwrites the other.
    ''' </summary>
    Public Property DataType As System.Data.DbType Implements IColumnDefinition.DataType
        Get
            Return m_DataType
        End Get
        Set(ByVal Value As System.Data.DbType)
            m_DataType = Value
        End Set
    End Property

    ' Property to permit the property mapper to access the column type value using sql server datatypes and convert them
    ' into the DbType equivalent values.
    <DatabaseColumnAttribute("user_type_id")> _
    Public Property ConvertType As Integer
        Get
            ' The getter returns the numeric DbType, not the sys.types id that was set, so a
            ' read does not round-trip. Setting 56 (int) stores DbType.Int32, which reads back
            ' as 11.
            Return CType(m_DataType, Integer)
        End Get
        Set(ByVal value As Integer)
            ' Use the SqlType to convert to a DbType. note that the user_type_id from the sys.types table will return
            ' one type, and not the specialised types returned from SQLServer.SqlDbType. 
            ' To convert, then SQLDbType should be taken from the sys.types.name value, not
            ' the user-type-id
            Select Case value
                ' Several SQL types collapse onto one DbType, so the SQL type cannot be
                ' recovered from DataType. char, nchar, varchar, nvarchar, text and ntext all
                ' become String, and decimal, numeric, money and smallmoney all become
                ' Decimal. Any id not listed here falls to Case Else and becomes Object.
                Case 127 ' sql bigint
                    m_DataType = DbType.Int64
                Case 173 ' sql binary
                    m_DataType = DbType.Binary
                Case 104 'sql bit
                    m_DataType = DbType.Boolean
                Case 175 'sql char
                    m_DataType = DbType.String
                ' date, datetime and smalldatetime all map to DateTime; only datetime2 gets
                ' DateTime2.
                Case 40 'sql date
                    m_DataType = DbType.DateTime
                Case 61 'sql datetime
                    m_DataType = DbType.DateTime
                Case 42 'sql datetime2
                    m_DataType = DbType.DateTime2
                Case 43 'sql datetimeoffset
                    m_DataType = DbType.DateTimeOffset
                Case 106 'sql decimal
                    m_DataType = DbType.Decimal
                Case 62 'sql float
                    m_DataType = DbType.Double
                Case 56 'sql int
                    m_DataType = DbType.Int32
                Case 60 'sql money
                    m_DataType = DbType.Decimal
                Case 239 'sql nchar
                    m_DataType = DbType.String
                Case 99 'sql ntext
                    m_DataType = DbType.String
                Case 108 'sql numeric
                    m_DataType = DbType.Decimal
                Case 231 'sql nvarchar
                    m_DataType = DbType.String
                Case 58 ' sql smalldatetime
                    m_DataType = DbType.DateTime
                Case 52 'sql smallint
                    m_DataType = DbType.Int16
                Case 122 'sql smallmoney
                    m_DataType = DbType.Decimal
                Case 98 'sql sql_variant
                    m_DataType = DbType.Object
                Case 35 'sql text
                    m_DataType = DbType.String
                Case 41 ' sql time
                    m_DataType = DbType.Time
                Case 189 ' TimeStamp - used internally by DBase but maps to rowversion when read.
                    m_DataType = DbType.Binary
                Case 48 'sql tinyint
                    m_DataType = DbType.Byte
                Case 36 'sql uniqueidentifier
                    m_DataType = DbType.Guid
                Case 165 'sql varbinary and BLOB (in access) Note that Access uses OLE data to store binary data, and this data
                    ' can be handled as a pointer to a specified file name with contents
                    ' (typically an image file) or as direct text data (such as a graphics bit-map
                    ' in text hex format, an XML chunk, or a url to an image file), so it is read as
                    ' a byte array and the application converts it into [something] as desired.
                    m_DataType = DbType.Binary
                Case 167 'sqlvarchar
                    m_DataType = DbType.String
                Case 241 'SQLXml
                    m_DataType = DbType.Xml
                ' These cases assign nothing, so m_DataType keeps whatever DataType or an
                ' earlier ConvertType set. On a fresh instance that is the DbType default.
                ' Adding an assignment here changes how image, real, hierarchyid, geometry,
                ' geography and sysname columns load.
                Case 34 'SqlImage
                    ' obsolete
                Case 59 ' SqlReal - 32bit single precision floating point and so can be mapped to DbType.double
                    ' obsolete
                Case 128 ' hierarchyid
                Case 129 ' geometry
                Case 130 'geography
                Case 256 ' sysname
                ' All of the above are specific to SqlServer and cannot easily be mapped to DbType, so they are left unchanged.
                ' Otherwise undefined types map to object.
                Case Else
                    ' As a sensible default, map to Object.
                    m_DataType = DbType.Object
            End Select


        End Set
    End Property

    ''' <summary>
    ''' ForeignKey is not part of IColumnDefinition, so code holding only the interface cannot
    ''' see it.
    ''' </summary>
    Public Property ForeignKey As IForeignKeyDefinition
        Get
            Return m_ForeignKey
        End Get
        Set(ByVal Value As IForeignKeyDefinition)
            m_ForeignKey = Value
        End Set
    End Property


    <DatabaseColumnAttribute("is_identity")> _
    Public Property IsIdentityColumn As Boolean Implements IColumnDefinition.IsIdentityColumn
        Get
            Return m_IsIdentityColumn
        End Get
        Set(ByVal Value As Boolean)
            m_IsIdentityColumn = Value
        End Set
    End Property


    Public Property IsPrimaryKey As Boolean Implements IColumnDefinition.IsPrimaryKey
        Get
            Return m_IsPrimaryKey
        End Get
        Set(ByVal Value As Boolean)
            m_IsPrimaryKey = Value
        End Set
    End Property

    Public Property Template As TemplateInfo Implements IColumnDefinition.Template
        Get
            Return m_Template
        End Get
        Set(ByVal Value As TemplateInfo)
            m_Template = Value
        End Set
    End Property

    ''' <summary>
    ''' The encryption and hash settings are plain stores with no cross-checks. A column can be
    ''' marked encrypted with no key name, or hashed with no salt property name.
    ''' </summary>
    Public Property EncryptField As Boolean Implements IColumnDefinition.EncryptField
        Get
            Return m_EncryptField
        End Get
        Set(Value As Boolean)
            m_EncryptField = Value
        End Set
    End Property
    Public Property EncryptionConfigKeyName As String Implements IColumnDefinition.EncryptionConfigKeyName
        Get
            Return m_EncryptionConfigKeyName
        End Get
        Set(Value As String)
            m_EncryptionConfigKeyName = Value
        End Set
    End Property

    Public Property DecryptAfterLoad As Boolean Implements IColumnDefinition.DecryptAfterLoad
        Get
            Return m_DecryptAfterLoad
        End Get
        Set(Value As Boolean)
            m_DecryptAfterLoad = Value
        End Set
    End Property

    Public Property IsHashedField As Boolean Implements IColumnDefinition.IsHashedField
        Get
            Return m_IsHashedField
        End Get
        Set(value As Boolean)
            m_IsHashedField = value
        End Set
    End Property

    Public Property HashedSaltPropertyName As String Implements IColumnDefinition.HashedSaltPropertyName
        Get
            Return m_HashedSaltPropertyName
        End Get
        Set(value As String)
            m_HashedSaltPropertyName = value
        End Set
    End Property

    Public Property PropertyType As String Implements IColumnDefinition.PropertyType
        Get
            Return m_PropertyType
        End Get
        Set(ByVal Value As String)
            m_PropertyType = value
        End Set
    End Property

    Public Property RelationTable As String Implements IColumnDefinition.RelationTable
        Get
            Return m_RelationTable
        End Get
        Set(ByVal Value As String)
            m_RelationTable = Value
        End Set
    End Property

    Public Property RelationshipType As RelationshipType Implements IColumnDefinition.RelationshipType
        Get
            Return m_RelationshipType
        End Get
        Set(ByVal Value As RelationshipType)
            m_RelationshipType = Value
        End Set
    End Property

    ''' <summary>
    ''' The child and parent column names are stored independently of ForeignKey; assigning
    ''' ForeignKey does not fill them.
    ''' </summary>
    Public Property RelationChildColumnName As String Implements IColumnDefinition.RelationChildColumnName
        Get
            Return m_ChildColumnName
        End Get
        Set(ByVal Value As String)
            m_ChildColumnName = Value
        End Set
    End Property

    Public Property RelationParentColumnName As String Implements IColumnDefinition.RelationParentColumnName
        Get
            Return m_ParentColumnName
        End Get
        Set(ByVal Value As String)
            m_ParentColumnName = Value
        End Set
    End Property

    Public Property IsNullable As Boolean Implements IColumnDefinition.IsNullable
        Get
            Return m_IsNullable
        End Get
        Set(ByVal Value As Boolean)
            m_IsNullable = value
        End Set
    End Property

    ''' <summary>
    ''' MaxLength, Precision and Scale accept any value without range checks.
    ''' </summary>
    Public Property MaxLength As Integer Implements IColumnDefinition.MaxLength
        Get
            Return m_MaxLength
        End Get
        Set(value As Integer)
            m_MaxLength = value
        End Set
    End Property

    Public Property Precision As Integer Implements IColumnDefinition.Precision
        Get
            Return m_Precision
        End Get
        Set(value As Integer)
            m_Precision = value
        End Set
    End Property

    Public Property Scale As Integer Implements IColumnDefinition.Scale
        Get
            Return m_Scale
        End Get
        Set(value As Integer)
            m_Scale = value
        End Set
    End Property
End Class
