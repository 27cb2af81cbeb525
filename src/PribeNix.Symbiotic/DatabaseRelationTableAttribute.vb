''' <summary>
''' Children joined to their parent through a relation table: ParentColumnName holds the parent's
''' key and ChildColumnName the child's; either defaults to the key column's own name.
''' </summary>
Public Class DatabaseRelationTableAttribute
    Inherits DatabaseRelationAttribute

    Public Sub New(tableName As String, Optional deferredLoad As Boolean = False)
        MyBase.New(tableName, deferredLoad)
    End Sub

    Public Property DeleteRelationOnly As Boolean
    Public Property ParentColumnName As String
    Public Property ChildColumnName As String

End Class
