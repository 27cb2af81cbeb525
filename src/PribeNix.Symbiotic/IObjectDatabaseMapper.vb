''' <summary>
''' Answers the mapping of an object: its table names, columns, keys and relations.
''' </summary>
Public Interface IObjectDatabaseMapper
    Function ObtainColumns(value As Object) As IList(Of DatabaseColumn)
    Function ObtainReadTableName(value As Object) As String
    Function ObtainWriteTableName(value As Object) As String
    Function ObtainPrimaryKeyColumns(value As Object) As IList(Of DatabaseColumn)
    Function ObtainPrimaryKeyColumns(cols As IList(Of DatabaseColumn)) As IList(Of DatabaseColumn)
    Function ObtainIdentityColumn(cols As IList(Of DatabaseColumn)) As DatabaseColumn
    Function ObtainRelations(value As Object) As IList(Of DatabaseRelation)
End Interface
