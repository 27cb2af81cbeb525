''' <summary>
''' A foreign key read from a database schema.
''' </summary>
Public Interface IForeignKeyDefinition
    Property ConstraintName As String
    Property ParentColumnId As Integer
    Property ParentTableId As Integer
    Property ParentTableName As String
    Property ReferenceColumnId As Integer
    Property ReferenceTableId As Integer
    Property ReferenceTableName As String
    Property RelationChildColumnName As String
    Property RelationParentColumnName As String
End Interface
