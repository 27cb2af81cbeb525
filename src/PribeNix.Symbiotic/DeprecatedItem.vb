''' <summary>
''' Row type for the Deprecated table: each property carries a DatabaseColumnAttribute naming its
''' column, with DeprecationId as the primary key. DeprecationManager loads these rows and compares
''' TableName and ColumnName with requested names. A ColumnName of * covers the whole table, and
''' ThrowException chooses between an exception and a trace message.
''' </summary>
<DatabaseTable("Deprecated")> _
<System.Diagnostics.DebuggerDisplay("Deprecated:  DeprecationId={DeprecationId}")> _
<System.CLSCompliant(True)> _
Public Class DeprecatedItem

#Region " private data columns "

    Private m_DeprecationId As Integer
    Private m_RelatedEntity As String
    Private m_TopicName As String
    Private m_TableName As String
    Private m_ColumnName As String
    Private m_ThrowException As Boolean
    Private m_Version As Decimal
    Private m_Notes As String

#End Region

#Region " public mapped data columns "

    ''' <summary>
    ''' The only Overridable mapped property, so a subclass can change how the key is read or set.
    ''' </summary>
    <DatabaseColumnAttribute("DeprecationId", IsPrimaryKey:=True, IsIdentityColumn:=False)> _
    Public Overridable Property DeprecationId() As Integer
        Get
            Return m_DeprecationId
        End Get
        Set(ByVal value As Integer)
            m_DeprecationId = value
        End Set
    End Property

    <DatabaseColumnAttribute("RelatedEntity", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property RelatedEntity() As String
        Get
            Return m_RelatedEntity
        End Get
        Set(ByVal value As String)
            m_RelatedEntity = value
        End Set
    End Property

    <DatabaseColumnAttribute("TopicName", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property TopicName() As String
        Get
            Return m_TopicName
        End Get
        Set(ByVal value As String)
            m_TopicName = value
        End Set
    End Property

    ''' <summary>
    ''' DeprecationManager calls ToLower on this value, so loaded rows are expected to have a
    ''' non-Nothing table name.
    ''' </summary>
    <DatabaseColumnAttribute("TableName", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal value As String)
            m_TableName = value
        End Set
    End Property

    ''' <summary>
    ''' A value of * after trimming marks the whole table; any other value is matched against one
    ''' column name, ignoring case.
    ''' </summary>
    <DatabaseColumnAttribute("ColumnName", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property ColumnName() As String
        Get
            Return m_ColumnName
        End Get
        Set(ByVal value As String)
            m_ColumnName = value
        End Set
    End Property

    ''' <summary>
    ''' True makes a match throw DeprecatedDataObjectUseException; False makes DeprecationManager
    ''' only write a trace message.
    ''' </summary>
    <DatabaseColumnAttribute("ThrowException", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property ThrowException() As Boolean
        Get
            Return m_ThrowException
        End Get
        Set(ByVal value As Boolean)
            m_ThrowException = value
        End Set
    End Property

    ''' <summary>
    ''' Compared for equality with the application version in DeprecationManager's query, so a row
    ''' applies only to exactly that version.
    ''' </summary>
    <DatabaseColumnAttribute("Version", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property Version() As Decimal
        Get
            Return m_Version
        End Get
        Set(ByVal value As Decimal)
            m_Version = value
        End Set
    End Property

    <DatabaseColumnAttribute("Notes", IsPrimaryKey:=False, IsIdentityColumn:=False)> _
    Public Property Notes() As String
        Get
            Return m_Notes
        End Get
        Set(ByVal value As String)
            m_Notes = value
        End Set
    End Property

#End Region

End Class
