''' <summary>
''' The base of the attributes that mark a property as a relation to child objects.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public MustInherit Class DatabaseRelationAttribute
    Inherits Attribute

    Protected Sub New(tableName As String, deferredLoad As Boolean)
        Me.TableName = tableName
        Me.DeferredLoad = deferredLoad
    End Sub

    Public Property TableName As String
    Public Property DeferredLoad As Boolean
    ''' <summary>
    ''' SQL that loads the children in place of the one the relation builder writes.
    ''' </summary>
    Public Property RelationSql As String

End Class
