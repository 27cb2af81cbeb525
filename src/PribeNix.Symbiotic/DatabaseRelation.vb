Imports System.Reflection

''' <summary>
''' A relation property read from its relation attribute.
''' </summary>
<DebuggerDisplay("DatabaseRelation: {ParentsChildPropertyName} {RelationshipType}")>
Public Class DatabaseRelation

    Public Property ParentChildRelationTableName As String
    Public Property DeferredLoad As Boolean
    Public Property DeleteRelationOnly As Boolean
    Public Property ParentColumnName As String
    Public Property ChildColumnName As String
    Public Property IdPropertyName As String
    Public Property Sql As String
    Public Property ParentsChildPropertyName As String
    Public Property RelationshipType As RelationshipType
    Public Property ChildType As Type
    Public Property IsMany As Boolean
    ''' <summary>
    ''' The parent's relation property, looked up once by RelationHelper.
    ''' </summary>
    Public Property PropertyInfo As PropertyInfo

End Class
