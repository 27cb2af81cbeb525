Imports System.Data.Common

''' <summary>
''' An open reader over a relation's child rows, with the relation and the SQL it runs.
''' </summary>
Public Class SequencedDataReaderResult

    Public Sub New(reader As DbDataReader, relation As DatabaseRelation, sql As String)
        DataReader = reader
        Me.Relation = relation
        Me.Sql = sql
    End Sub

    Public ReadOnly Property DataReader As DbDataReader
    Public ReadOnly Property Relation As DatabaseRelation
    Public ReadOnly Property Sql As String

End Class
