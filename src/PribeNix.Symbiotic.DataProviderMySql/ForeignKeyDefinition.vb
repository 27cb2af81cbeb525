' One row of SchemaFactoryMySql's foreign key query: the table holding the key and the table it references.
<System.Diagnostics.DebuggerDisplay("ForeignKeyDefinition: {ParentTableName} rt={ReferenceTableName} {ConstraintName}")>
Public Class ForeignKeyDefinition
    Implements IForeignKeyDefinition

    ''' <summary>
    ''' Only ParentTableName and ReferenceTableName name a result column here. The ids,
    ''' ConstraintName and the relation column names carry no attribute.
    ''' </summary>
    Public Property ConstraintName As String Implements IForeignKeyDefinition.ConstraintName
    Public Property ParentColumnId As Integer Implements IForeignKeyDefinition.ParentColumnId
    Public Property ParentTableId As Integer Implements IForeignKeyDefinition.ParentTableId
    ''' <summary>
    ''' The table holding the key comes from "parenttable", and the table it references comes from
    ''' "ReferencedTable".
    ''' </summary>
    <DatabaseColumnAttribute("parenttable")>
    Public Property ParentTableName As String Implements IForeignKeyDefinition.ParentTableName
    Public Property ReferenceColumnId As Integer Implements IForeignKeyDefinition.ReferenceColumnId
    Public Property ReferenceTableId As Integer Implements IForeignKeyDefinition.ReferenceTableId
    <DatabaseColumnAttribute("ReferencedTable")>
    Public Property ReferenceTableName As String Implements IForeignKeyDefinition.ReferenceTableName
    ''' <summary>
    ''' The child and parent column names are plain stores; nothing here fills them from the table
    ''' names.
    ''' </summary>
    Public Property RelationChildColumnName As String Implements IForeignKeyDefinition.RelationChildColumnName
    Public Property RelationParentColumnName As String Implements IForeignKeyDefinition.RelationParentColumnName
End Class
