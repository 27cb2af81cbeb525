''' <summary>
''' Maps a relation's child row, and the parent key it carries, into a RelationResult.
''' </summary>
Public NotInheritable Class DataReaderHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The child select gives the parent key under RelationSqlBuilderSqlServer.ParentKeyAlias,
    ''' which is not mapped into the child.
    ''' </summary>
    Public Shared Function DataReaderToRelationResult(factory As IDatabaseTypesFactory, reader As SequencedDataReaderResult, childColumns As IList(Of DatabaseColumn), parentColumn As DatabaseColumn, childType As Type) As RelationResult
        Dim result As New RelationResult
        result.ChildItem = Activator.CreateInstance(childType)
        ObjectLoader.LoadItem(reader.DataReader, result.ChildItem, ObjectLoader.ObtainFieldProperties(reader.DataReader, childType, childColumns))
        result.ParentId = reader.DataReader(RelationSqlBuilderSqlServer.ParentKeyAlias)
        Return result
    End Function

End Class
