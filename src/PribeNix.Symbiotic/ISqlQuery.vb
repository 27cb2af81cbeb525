Imports System.Data.Common

''' <summary>
''' A SQL statement with its label and parameters, run by the object loader.
''' </summary>
Public Interface ISqlQuery
    ReadOnly Property Sql As String
    ReadOnly Property Label As String
    ReadOnly Property Parameters As IList(Of DbParameter)
    Property ShouldPerformValidation As Boolean
    ''' <summary>
    ''' The item type ParallelLoadItems maps the rows into.
    ''' </summary>
    Property ReturnType As Type
    Sub AddParameter(parameter As DbParameter)
    Sub CreateAndAddParameter(factory As IDatabaseTypesFactory, dbType As DbType, name As String, value As Object)
End Interface
