Imports PribeNix.Symbiotic
''' <summary>
''' Each property is a plain get/set over its own private field with no checks. Setters accept
''' Nothing, and the list setters keep the caller's reference.
''' </summary>
<DatabaseTable("user_tables")>
<DebuggerDisplay("TableDefinition: {m_Id} {m_Name} {m_ObjectName}")>
Public Class TableDefinition
    Implements ITableDefinition
    ''' <summary>
    ''' Tables from SchemaFactoryDB2.ObtainTables keep 0 here, because that query selects 0 as id.
    ''' </summary>
    Private m_Id As Integer
    ''' <summary>
    ''' Name and ObjectName are stored separately; nothing here derives one from the other.
    ''' </summary>
    Private m_Name As String
    Private m_ObjectName As String
    ''' <summary>
    ''' Left as Nothing until assigned. ObtainTables always assigns it, possibly an empty list.
    ''' </summary>
    Private m_Columns As IList(Of IColumnDefinition)
    ''' <summary>
    ''' Include defaults to False, so a table is excluded until it is marked. Columns, by contrast,
    ''' start included.
    ''' </summary>
    Private m_Include As Boolean
    Private m_Template As TemplateInfo
    ''' <summary>
    ''' Both lists start empty, so callers can add without a null check. Relations is never filled
    ''' by SchemaFactoryDB2.
    ''' </summary>
    Private m_ImplementsTemplates As IList(Of TemplateInfo) = New List(Of TemplateInfo)
    Private m_Relations As IList(Of IForeignKeyDefinition) = New List(Of IForeignKeyDefinition)

    Public Property Include As Boolean Implements ITableDefinition.Include
        Get
            Return m_Include
        End Get
        Set(value As Boolean)
            m_Include = value
        End Set
    End Property

    Public Property Id As Integer Implements ITableDefinition.Id
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property Name As String Implements ITableDefinition.Name
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Public Property ObjectName As String Implements ITableDefinition.ObjectName
        Get
            Return m_ObjectName
        End Get
        Set(value As String)
            m_ObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so edits through it change this table's columns.
    ''' Before ObtainTables assigns it, the getter returns Nothing, so check before iterating.
    ''' </summary>
    Public Property Columns As IList(Of IColumnDefinition) Implements ITableDefinition.Columns
        Get
            Return m_Columns
        End Get
        Set(value As IList(Of IColumnDefinition))
            m_Columns = value
        End Set
    End Property

    Public Property ObjectTemplate As TemplateInfo Implements ITableDefinition.ObjectTemplate
        Get
            Return m_Template
        End Get
        Set(value As TemplateInfo)
            m_Template = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the given reference, so later changes to that list show through here.
    ''' Assigning Nothing replaces the empty list the field starts with.
    ''' </summary>
    Public Property ImplementsTemplates As IList(Of TemplateInfo) Implements ITableDefinition.ImplementsTemplates
        Get
            Return m_ImplementsTemplates
        End Get
        Set(value As IList(Of TemplateInfo))
            m_ImplementsTemplates = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live list, so items added through it stay on this table.
    ''' </summary>
    Public Property Relations As IList(Of IForeignKeyDefinition) Implements ITableDefinition.Relations
        Get
            Return m_Relations
        End Get
        Set(value As IList(Of IForeignKeyDefinition))
            m_Relations = value
        End Set
    End Property

End Class
