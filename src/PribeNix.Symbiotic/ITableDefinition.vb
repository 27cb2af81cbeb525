''' <summary>
''' A table or view read from a database schema.
''' </summary>
Public Interface ITableDefinition
    Property Include As Boolean
    Property Id As Integer
    Property Name As String
    Property ObjectName As String
    Property Columns As IList(Of IColumnDefinition)
    Property ObjectTemplate As TemplateInfo
    Property ImplementsTemplates As IList(Of TemplateInfo)
    Property Relations As IList(Of IForeignKeyDefinition)
End Interface
