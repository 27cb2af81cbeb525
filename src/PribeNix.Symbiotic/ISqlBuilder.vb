Namespace DataProvider

    ''' <summary>
    ''' Builds the insert, update, delete and select SQL for a mapped class.
    ''' </summary>
    Public Interface ISqlBuilder
        ''' <summary>
        ''' The three CreateItemSelect overloads take the id as Decimal, Guid or Object; Visual
        ''' Basic picks by the argument's static type, so an Integer id widens to Decimal rather
        ''' than Object.
        ''' </summary>
        Function CreateColumnsSelectionSql(columns As IList(Of DatabaseColumn)) As String
        Function CreateDelete(value As Type) As String
        Function CreateInsert(value As Type) As String
        ''' <summary>
        ''' CreateInsertTrack takes the object itself, not its Type, unlike the other insert, update
        ''' and delete builders.
        ''' </summary>
        Function CreateInsertTrack(value As Object) As String
        Function CreateUpdate(value As Type) As String
        Function CreateItemSelect(factory As IDatabaseTypesFactory, value As Type, id As Decimal) As ISqlQuery
        Function CreateItemSelect(factory As IDatabaseTypesFactory, value As Type, id As Guid) As ISqlQuery
        Function CreateItemSelect(factory As IDatabaseTypesFactory, value As Type, id As Object) As ISqlQuery
        Function ObtainReservedNameSafeColumnName(columnName As String) As String
        Function CreateSqlParameterName(value As DatabaseColumn) As String
        Function CreateParameterName(value As DatabaseColumn) As String
    End Interface

End Namespace
