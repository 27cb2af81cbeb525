''' <summary>
''' One child whose ParentColumnName holds the parent's key.
''' </summary>
Public Class DatabaseRelationOneToOneAttribute
    Inherits DatabaseRelationAttribute

    Public Sub New(tableName As String, parentColumnName As String, Optional deferredLoad As Boolean = False)
        MyBase.New(tableName, deferredLoad)
        Me.ParentColumnName = parentColumnName
    End Sub

    Public Property ParentColumnName As String

End Class
