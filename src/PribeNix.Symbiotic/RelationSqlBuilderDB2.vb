' Builds relation SQL for DB2 by reusing the SQL Server relation builder and changing only how
' parameters are made. Suffixes are empty and every parameter is the positional marker ?.
' CreateParameter sends enum values as Integer and Guid values as their string form.
Imports System.Reflection
Imports System.Data.Common

Public Class RelationSqlBuilderDB2
    Inherits RelationSqlBuilderSqlServer

#Region "Constructor(s)"

    Public Sub New(factory As IDatabaseTypesFactory)

        MyBase.New(factory, factory.CreatedSqlBuilder)

    End Sub

#End Region

    Public Overrides Function ObtainSuffixParent() As String
        Return String.Empty
    End Function

    Public Overrides Function ObtainSuffixChild() As String
        Return String.Empty
    End Function

    Protected Overrides Function CreateParameter(factory As IDatabaseTypesFactory, command As DbCommand, col As DatabaseColumn, ByVal value As Object, suffix As String) As DbParameter

        If col.PropertyInfo Is Nothing Then
            ' The PropertyInfo is cached on the column from the first value seen and reused for
            ' later values.
            col.PropertyInfo = ObjectReflector.ObtainPropertyInfo(value, col.MappedPropertyName)
        End If

        Dim paramPropertyType As Type = col.PropertyInfo.PropertyType
        ' Every parameter is named "?" and suffix is ignored, so parameters are matched by
        ' position and must be added in placeholder order.
        Dim param As DbParameter = factory.CreateParameter(command, "?", factory.PropertyTypeToDatabaseType(col))
        param.Direction = ParameterDirection.Input
        Dim paramValue As Object = ObjectReflector.ObtainChangeTrackingPropertyValue(value, col.MappedPropertyName)
        If paramValue Is Nothing Then
            paramValue = DBNull.Value
        End If

        ' Enums are detected by their base type name and sent as CInt of the value.
        If paramPropertyType.GetTypeInfo.BaseType.Name.ToLower = "enum" Then
            param.Value = CInt(paramValue)
        Else
            param.Value = paramValue
        End If

        Dim paramTypeLower As String = Nothing
        ' For Nullable(Of T) the check uses T, so Guid? is treated like Guid.
        If paramPropertyType.GetTypeInfo.Name = "Nullable`1" Then
            paramTypeLower = paramPropertyType.GetTypeInfo.GenericTypeArguments(0).Name.ToLower
        Else
            paramTypeLower = paramPropertyType.GetTypeInfo.Name.ToLower
        End If

        If paramTypeLower = "guid" Then
            ' A DBNull value is left as is; any other Guid goes out as its string.
            If Not paramValue Is Nothing AndAlso Not TypeOf paramValue Is DBNull Then
                param.Value = CType(paramValue, Guid).ToString

            End If

        End If

        Return param
    End Function

End Class
