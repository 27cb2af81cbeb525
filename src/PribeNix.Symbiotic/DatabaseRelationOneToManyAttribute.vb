''' <summary>
''' A collection of children whose ParentColumnName holds the parent's key. The child column the
''' code generator writes is taken for its form only.
''' </summary>
Public Class DatabaseRelationOneToManyAttribute
    Inherits DatabaseRelationAttribute

    Public Sub New(tableName As String, parentColumnName As String, Optional childColumnName As String = Nothing, Optional deferredLoad As Boolean = False)
        MyBase.New(tableName, deferredLoad)
        Me.ParentColumnName = parentColumnName
    End Sub

    Public Property ParentColumnName As String

End Class
