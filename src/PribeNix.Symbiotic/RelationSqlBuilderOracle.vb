' Builds relation SQL for Oracle on top of the SQL Server relation builder. BuildIn writes parent
' key values as literals through the factory's SQL appender and splits long lists into several IN
' lists joined by OR. CreateParameter names each parameter from the SQL builder plus the suffix,
' and sends Guid values as byte arrays and enums as Integer.
Imports System.Reflection
Imports System.Data.Common
Imports System.Text

Public Class RelationSqlBuilderOracle
    Inherits RelationSqlBuilderSqlServer

#Region "Constructor(s)"

    Public Sub New(factory As IDatabaseTypesFactory)
        MyBase.New(factory, factory.CreatedSqlBuilder)
    End Sub

#End Region

    ''' <summary>
    ''' The result closes and reopens lists with ) or column in (, so the surrounding SQL must
    ''' supply the first in ( and the last ). Trace for 450 parents: indices 0 to 200 fill the first
    ''' list, 201 to 401 the second, and 402 to 449 the third.
    ''' </summary>
    Protected Overrides Function BuildIn(parents As IList, primaryKeyColumn As DatabaseColumn) As String

        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If

        If primaryKeyColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(primaryKeyColumn))
        End If

        Dim sb = New StringBuilder
        Dim sva = Factory.CreateSqlAppender

        sb.Append(Environment.NewLine)
        Dim tenCounter As Integer
        Dim inCounter As Integer

        For i As Integer = 0 To parents.Count - 1
            Dim parent As Object = parents(i)
            Dim val As Object = ObjectReflector.ObtainPropertyValue(parent, primaryKeyColumn.MappedPropertyName)

            ' No comma goes before the first value of each list, since inCounter is 0 there.
            If (tenCounter > 0) And (inCounter > 0) Then
                sb.Append(", ")
            End If
            sva.AppendValue(val, sb)

            tenCounter += 1
            inCounter += 1

            ' tenCounter never resets, so a line break follows every tenth value overall, not
            ' every tenth value per list.
            If (tenCounter Mod 10) = 0 Then
                sb.Append(Environment.NewLine)
            End If

            ' A new list opens only when values remain, so 201 or 402 parents end without an empty one.
            If (inCounter > 200) And (i < parents.Count - 1) Then
                inCounter = 0
                sb.Append(" ) or ")
                sb.Append(primaryKeyColumn.DatabaseColumnName)
                sb.Append(" in (")
            End If

        Next

        Return sb.ToString
    End Function

    Protected Overrides Function CreateParameter(factory As IDatabaseTypesFactory, command As DbCommand, col As DatabaseColumn, ByVal value As Object, suffix As String) As DbParameter

        If col.PropertyInfo Is Nothing Then
            col.PropertyInfo = ObjectReflector.ObtainPropertyInfo(value, col.MappedPropertyName)
        End If

        Dim paramPropertyType As Type = col.PropertyInfo.PropertyType
        Dim param As DbParameter = factory.CreateParameter(command, ObtainSqlBuilder.CreateParameterName(col) & suffix, factory.PropertyTypeToDatabaseType(col))
        param.Direction = ParameterDirection.Input
        Dim paramValue As Object = ObjectReflector.ObtainChangeTrackingPropertyValue(value, col.MappedPropertyName)
        If paramValue Is Nothing Then
            paramValue = DBNull.Value
        End If

        ' regretfully, CLR Guids have to be convereted in this instance toByteArray.

        param.Value = paramValue

        If paramPropertyType.GetTypeInfo.BaseType.Name.ToLower = "enum" Then
            param.Value = CInt(paramValue)
        End If

        Dim paramTypeLower As String = Nothing
        If paramPropertyType.GetTypeInfo.Name = "Nullable`1" Then
            paramTypeLower = paramPropertyType.GetTypeInfo.GenericTypeArguments(0).Name.ToLower
        Else
            paramTypeLower = paramPropertyType.GetTypeInfo.Name.ToLower
        End If

        If paramTypeLower = "guid" Then
            If Not paramValue Is Nothing AndAlso Not TypeOf paramValue Is DBNull Then
                ' Covers Guid and Nullable(Of Guid) alike; a DBNull value stays DBNull.
                param.Value = CType(paramValue, Guid).ToByteArray
            End If
        End If


        Return param
    End Function
End Class
