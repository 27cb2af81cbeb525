' Holds one table or view found in the database: its id, name, columns, templates and foreign-key
' relations. SchemaFactorySqlServer.ObtainTables fills Id and Name from a sys.objects query and
' assigns Columns later from a separate per-table column query. The two template and relation
' lists start empty, but Columns stays Nothing until it is assigned.
Option Strict On

' Acts as a bucket class for a specific table.
<System.Diagnostics.DebuggerDisplay("TableDefinition: {m_Id} {m_Name} {m_ObjectName}")> _
Public Class TableDefinition
    Implements ITableDefinition


    Public Sub New()

    End Sub


    Private m_Id As Integer
    Private m_Name As String
    Private m_ObjectName As String
    ''' <summary>
    ''' Nothing until assigned; ObtainTables sets it after the column queries finish, so read it
    ''' only after loading.
    ''' </summary>
    Private m_Columns As IList(Of IColumnDefinition)
    ''' <summary>
    ''' Defaults to False, unlike ColumnDefinition whose Include starts True.
    ''' </summary>
    Private m_Include As Boolean
    Private m_Template As TemplateInfo
    ''' <summary>
    ''' Starts as an empty list so callers can add to it at once; the setter may replace it with any
    ''' list, including Nothing.
    ''' </summary>
    Private m_ImplementsTemplates As IList(Of TemplateInfo) = New List(Of TemplateInfo)
    Private m_Relations As IList(Of IForeignKeyDefinition) = New List(Of IForeignKeyDefinition)

    Public Property Include As Boolean Implements ITableDefinition.Include
        Get
            Return m_Include
        End Get
        Set(ByVal value As Boolean)
            m_Include = value
        End Set
    End Property

    Public Property Id As Integer Implements ITableDefinition.Id
        Get
            Return m_Id
        End Get
        Set(ByVal Value As Integer)
            m_Id = Value
        End Set
    End Property

    Public Property Name As String Implements ITableDefinition.Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property ObjectName As String Implements ITableDefinition.ObjectName
        Get
            Return m_ObjectName
        End Get
        Set(ByVal Value As String)
            m_ObjectName = Value
        End Set
    End Property

    Public Property Columns As IList(Of IColumnDefinition) Implements ITableDefinition.Columns
        Get
            Return m_Columns
        End Get
        Set(ByVal Value As IList(Of IColumnDefinition))
            m_Columns = Value
        End Set
    End Property

    Public Property ObjectTemplate() As Symbiotic.TemplateInfo Implements Symbiotic.ITableDefinition.ObjectTemplate
        Get
            Return m_Template
        End Get
        Set(value As Symbiotic.TemplateInfo)
            m_Template = value
        End Set
    End Property

    Public Property ImplementsTemplates() As IList(Of TemplateInfo) Implements Symbiotic.ITableDefinition.ImplementsTemplates
        Get
            Return m_ImplementsTemplates
        End Get
        Set(value As IList(Of Symbiotic.TemplateInfo))
            m_ImplementsTemplates = value
        End Set
    End Property

    Public Property Relations As IList(Of IForeignKeyDefinition) Implements Symbiotic.ITableDefinition.Relations
        Get
            Return m_Relations
        End Get
        Set(value As IList(Of IForeignKeyDefinition))
            m_Relations = value
        End Set
    End Property
End Class
