''' <summary>
''' Builds the select that loads a relation's children for a list of parents.
''' </summary>
Public Interface IRelationSqlBuilder
    Function BuildIn(parents As IList, primaryKeyColumn As DatabaseColumn) As String
    Function CreateChildrenSelectFromParents(primaryKeyColumn As DatabaseColumn, relation As DatabaseRelation, childObject As Object, parent As Object, inSql As String) As String
End Interface
