Imports PribeNix.Symbiotic
Imports PribeNix.Symbiotic.DataProviderPostgreSql

''' <summary>
''' Both deprecation tests build an insert for this type, which makes the deprecation manager look
''' up core_legacy and its old_name column.
''' </summary>
<DatabaseTable("core_legacy")>
Public Class CoreLegacy
    <DatabaseColumn("legacy_id", IsPrimaryKey:=True)>
    Public Property Id As Integer
    <DatabaseColumn("old_name")>
    Public Property OldName As String
End Class

Public Class CoreDeprecationTests

    Private Shared Function CreateFactory() As RecordingPostgreSqlFactory
        ' Deprecation checks are on for topic core at version 1, so a Deprecated row whose
        ' TopicName is other does not apply.
        Return New RecordingPostgreSqlFactory With {.CheckForDeprecatedItems = True, .DeprecationTopic = "core", .ApplicationVersion = 1D}
    End Function

    <Fact>
    Public Sub ReadErrorIsRecordedWhenThereIsNoDeprecatedTable()
        ' With no Deprecated table the lookup fails, yet CreateInsert still returns; the failure
        ' is kept as one DatabaseReadException for ObtainErrors.
        ExecuteOn(New RecordingPostgreSqlFactory, "drop table if exists Deprecated")
        Dim factory = CreateFactory()
        Call New SqlBuilderPostgresSql(factory).CreateInsert(GetType(CoreLegacy))
        Assert.IsType(Of DatabaseReadException)(factory.CreateDeprecationManager().ObtainErrors().Single())
    End Sub

    <Fact>
    Public Sub DeprecatedRowsTraceOrThrow()
        ExecuteOn(New RecordingPostgreSqlFactory, "drop table if exists Deprecated",
                "create table Deprecated (DeprecationId integer primary key, RelatedEntity varchar(40), TopicName varchar(40), TableName varchar(40), ColumnName varchar(40), ThrowException boolean, Version numeric(6,2), Notes varchar(40))",
                "insert into Deprecated values (1, null, 'core', 'core_legacy', 'old_name', false, 1, null), (2, null, 'core', 'core_gone', '*', true, 1, null), (3, null, 'other', 'core_legacy', '*', true, 1, null)")
        Dim factory = CreateFactory()

        ' Row 1 matches topic, table and column without ThrowException, so it only traces at level
        ' 501; row 3 would throw for the whole table but belongs to topic other.
        Call New SqlBuilderPostgresSql(factory).CreateInsert(GetType(CoreLegacy))
        Assert.Equal({"501 Deprecated database object. Table: core_legacy Column: old_name"}, factory.Traced)

        ' Row 2 marks all of core_gone with ThrowException true, so checking that table name
        ' throws.
        Assert.Throws(Of DeprecatedDataObjectUseException)(Sub() factory.CreateDeprecationManager().CheckTableName("core_gone"))
    End Sub

End Class
