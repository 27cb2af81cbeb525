Imports System.Collections.Generic
Imports PribeNix.Symbiotic

''' <summary>
''' Describes a database table and the columns read for it.
''' </summary>
<System.Diagnostics.DebuggerDisplay("TableDefinition: {m_Id} {m_Name} {m_ObjectName}")>
Public Class TableDefinition
    Implements ITableDefinition

    Private m_Id As Int32
    Private m_Name As String
    Private m_ObjectName As String
    ''' <summary>
    ''' Stays Nothing until Columns is assigned, as ObtainTables does. Callers must not assume a
    ''' list is present.
    ''' </summary>
    Private m_Columns As IList(Of IColumnDefinition)
    ''' <summary>
    ''' Defaults to False, so a table is excluded until it is marked.
    ''' </summary>
    Private m_Include As Boolean
    ''' <summary>
    ''' The Template to apply to the table to create a class.
    ''' </summary>
    Private m_Template As TemplateInfo

    ''' <summary>
    ''' List of interfaces to apply to the object created.
    ''' </summary>
    Private m_ImplementsTemplates As IList(Of TemplateInfo) = New List(Of TemplateInfo)
    ''' <summary>
    ''' Both lists start empty so callers can add to them without a null check. Their setters can
    ''' still replace them with Nothing.
    ''' </summary>
    Private m_Relations As IList(Of IForeignKeyDefinition) = New List(Of IForeignKeyDefinition)

    ''' <summary>
    ''' Public facing include
    ''' </summary>
    Public Property Include As Boolean Implements ITableDefinition.Include
        Get
            Return m_Include
        End Get
        Set(value As Boolean)
            m_Include = value
        End Set
    End Property

    ''' <summary>
    ''' Public Id
    ''' </summary>
    Public Property Id() As Int32 Implements ITableDefinition.Id
        Get
            Return m_Id
        End Get
        Set(ByVal value As Int32)
            m_Id = value
        End Set
    End Property

    ''' <summary>
    ''' Public Name
    ''' </summary>
    Public Property Name() As String Implements ITableDefinition.Name
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Public ObjectName
    ''' </summary>
    Public Property ObjectName() As String Implements ITableDefinition.ObjectName
        Get
            Return m_ObjectName
        End Get
        Set(ByVal value As String)
            m_ObjectName = value
        End Set
    End Property

    ''' <summary>
    ''' Public Columns List
    ''' </summary>
    Public Property Columns() As IList(Of IColumnDefinition) Implements ITableDefinition.Columns
        Get
            ' Returns the stored list itself, so changes made through it change this table's
            ' columns.
            Return m_Columns
        End Get
        Set(ByVal value As IList(Of IColumnDefinition))
            m_Columns = value
        End Set
    End Property

    ''' <summary>
    ''' Template to apply to object.
    ''' </summary>
    Public Property ObjectTemplate As TemplateInfo Implements ITableDefinition.ObjectTemplate
        Get
            Return m_Template
        End Get
        Set(ByVal value As TemplateInfo)
            m_Template = value
        End Set
    End Property

    ''' <summary>
    ''' Implements is how interfaces can be applied to object definitions.
    ''' </summary>
    Public Property ImplementsTemplates As IList(Of TemplateInfo) Implements ITableDefinition.ImplementsTemplates
        Get
            Return m_ImplementsTemplates
        End Get
        Set(ByVal value As IList(Of TemplateInfo))
            ' Stores the given list reference. Later changes to that list are seen through this
            ' property.
            m_ImplementsTemplates = value
        End Set
    End Property

    Public Property Relations As IList(Of IForeignKeyDefinition) Implements ITableDefinition.Relations
        Get
            Return m_Relations
        End Get
        Set(ByVal value As IList(Of IForeignKeyDefinition))
            m_Relations = value
        End Set
    End Property

End Class
