''' <summary>
''' Runs queries and maps their rows into new objects.
''' </summary>
Public Interface IObjectLoader
    Function ObtainItems(Of T)(factory As IDatabaseTypesFactory, query As ISqlQuery) As IList(Of T)
    Function ParallelLoadItems(queries As IList(Of ISqlQuery)) As IList(Of IList)
End Interface
