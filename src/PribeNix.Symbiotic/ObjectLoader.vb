Imports System.Data.Common
Imports System.Globalization
Imports System.Reflection

''' <summary>
''' Runs a query and maps each row into a new item. A reader field goes to the property whose
''' DatabaseColumnAttribute names it, else to the public property of the same name, case and
''' underscores ignored. The relations of the items that are not deferred are loaded after them.
''' </summary>
Public Class ObjectLoader
    Implements IObjectLoader

    Private m_Factory As IDatabaseTypesFactory

    Public Sub New(factory As IDatabaseTypesFactory)
        m_Factory = factory
    End Sub

    Public Function ObtainItems(Of T)(factory As IDatabaseTypesFactory, query As ISqlQuery) As IList(Of T) Implements IObjectLoader.ObtainItems
        Return CType(LoadItems(factory, query, GetType(T)), IList(Of T))
    End Function

    ''' <summary>
    ''' Runs the queries side by side and returns one List(Of query.ReturnType) per query, in the
    ''' queries' order.
    ''' </summary>
    Public Function ParallelLoadItems(queries As IList(Of ISqlQuery)) As IList(Of IList) Implements IObjectLoader.ParallelLoadItems
        Dim results(queries.Count - 1) As IList
        Parallel.For(0, queries.Count, Sub(i) results(i) = LoadItems(m_Factory, queries(i), queries(i).ReturnType))
        Return results.ToList()
    End Function

    Private Shared Function LoadItems(factory As IDatabaseTypesFactory, query As ISqlQuery, itemType As Type) As IList
        If query.ShouldPerformValidation AndAlso query.Sql.Contains("'") Then
            Throw New SqlInjectionValidationException("The sql holds a quote and validation is on. Label: " & query.Label)
        End If

        Dim items As IList = factory.CreateReturnCollection(itemType)
        Dim connection As DbConnection = factory.CreateConnection()
        Try
            Dim command As DbCommand = factory.CreateCommand(connection)
            command.CommandText = query.Sql
            For Each parameter As DbParameter In query.Parameters
                command.Parameters.Add(parameter)
            Next
            CheckSqlTracer(factory, command, query.Label)
            Using reader As DbDataReader = CommandExecuteHelper.CommandExecuteReader(factory, CommandExecutionType.CommandRead, command, query.Label)
                Dim properties As PropertyInfo() = Nothing
                While reader.Read()
                    Dim item As Object = Activator.CreateInstance(itemType)
                    If properties Is Nothing Then
                        properties = ObtainFieldProperties(reader, itemType, factory.CreateObjectDatabaseMapper().ObtainColumns(item))
                    End If
                    LoadItem(reader, item, properties)
                    items.Add(item)
                End While
            End Using
            ' The parameters are freed so that the query can run again on another command.
            command.Parameters.Clear()
        Finally
            connection.Close()
        End Try

        LoadRelations(factory, items)
        Return items
    End Function

    Private Shared Sub LoadRelations(factory As IDatabaseTypesFactory, items As IList)
        If items.Count = 0 Then
            Return
        End If
        Dim relations As IList(Of DatabaseRelation) = ObjectReflector.ObtainRelationsToLoad(items(0))
        If relations.Count = 0 Then
            Return
        End If
        Dim primaryKeyColumn As DatabaseColumn = factory.CreateObjectDatabaseMapper().ObtainPrimaryKeyColumns(items(0))(0)
        Dim parents As New List(Of Object)(items.Cast(Of Object)())
        For Each relation As DatabaseRelation In relations
            If String.IsNullOrEmpty(relation.Sql) Then
                relation.Sql = RelationHelper.BuildRelationSql(factory, primaryKeyColumn, parents, relation)
            End If
            RelationHelper.ProcessRelationSql(factory, primaryKeyColumn, relation, parents)
        Next
    End Sub

    ''' <summary>
    ''' Sets the item's properties from the current row. DBNull leaves a property at its default.
    ''' </summary>
    Friend Shared Sub LoadItem(reader As DbDataReader, item As Object, properties As PropertyInfo())
        For i As Integer = 0 To reader.FieldCount - 1
            Dim prop As PropertyInfo = properties(i)
            Dim value As Object = reader.GetValue(i)
            If prop Is Nothing OrElse Not prop.CanWrite OrElse TypeOf value Is DBNull Then
                Continue For
            End If
            Try
                prop.SetValue(item, ConvertValue(value, prop.PropertyType), Nothing)
            Catch ex As Exception
                Throw New ColumnLoadException("Unable to load column: " & reader.GetName(i) & " into property: " & prop.Name & " of type: " & item.GetType().FullName, ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The property each reader field goes to, by field index; Nothing where no property takes it.
    ''' </summary>
    Friend Shared Function ObtainFieldProperties(reader As DbDataReader, itemType As Type, columns As IList(Of DatabaseColumn)) As PropertyInfo()
        Dim properties(reader.FieldCount - 1) As PropertyInfo
        For i As Integer = 0 To reader.FieldCount - 1
            properties(i) = FindProperty(itemType, columns, reader.GetName(i))
        Next
        Return properties
    End Function

    Private Shared Function FindProperty(itemType As Type, columns As IList(Of DatabaseColumn), fieldName As String) As PropertyInfo
        For Each column As DatabaseColumn In columns
            If String.Equals(column.DatabaseColumnName, fieldName, StringComparison.OrdinalIgnoreCase) Then
                Return column.PropertyInfo
            End If
        Next
        Dim bareName As String = fieldName.Replace("_", String.Empty)
        For Each prop As PropertyInfo In itemType.GetProperties()
            If String.Equals(prop.Name.Replace("_", String.Empty), bareName, StringComparison.OrdinalIgnoreCase) Then
                Return prop
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function ConvertValue(value As Object, propertyType As Type) As Object
        Dim targetType As Type = If(Nullable.GetUnderlyingType(propertyType), propertyType)
        If targetType.IsInstanceOfType(value) Then
            Return value
        End If
        If targetType.IsEnum Then
            If TypeOf value Is String Then
                Return [Enum].Parse(targetType, CStr(value), True)
            End If
            Return [Enum].ToObject(targetType, Convert.ChangeType(value, [Enum].GetUnderlyingType(targetType), CultureInfo.InvariantCulture))
        End If
        If targetType Is GetType(Guid) Then
            If TypeOf value Is Byte() Then
                Return New Guid(CType(value, Byte()))
            End If
            Return New Guid(value.ToString())
        End If
        Return Convert.ChangeType(value, targetType, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Hands the command's SQL to the factory's SQL tracer when the factory traces SQL.
    ''' </summary>
    Public Shared Sub CheckSqlTracer(factory As IDatabaseTypesFactory, command As DbCommand, label As String)
        If factory.ShouldTraceSql Then
            factory.CreateSqlTracer().TraceSql(label, command.CommandText)
        End If
    End Sub

End Class
