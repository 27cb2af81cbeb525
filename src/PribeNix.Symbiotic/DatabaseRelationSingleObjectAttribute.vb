''' <summary>
''' A relation to a single object found by an id property.
''' </summary>
Public Class DatabaseRelationSingleObjectAttribute
    Inherits DatabaseRelationAttribute

    Public Sub New(tableName As String, idPropertyName As String, Optional deferredLoad As Boolean = False)
        MyBase.New(tableName, deferredLoad)
        Me.IdPropertyName = idPropertyName
    End Sub

    Public Property IdPropertyName As String

End Class
