' Turns an object's mapped columns into parameters on a DbCommand, reading each value through
' ObjectReflector and converting it for the target database. AddParametersPrimaryKeys adds only
' key values and, for deletes and updates, the current row version. AddParameters adds every
' column, skipping identity columns unless allowed, and stamps a fresh row version onto both the
' parameter and the object. Both methods name parameters "?" on DB2LUW and use sqlBuilder's names
' elsewhere, so parameters go in the order of cols. Any previous row version is added as a
' separate parameter after all the others.
Imports System.Data.Common
Imports System.Runtime.CompilerServices
Imports System.Reflection

''' <summary>
''' Adds paramertes to a <see cref="DbCommand"/>
''' </summary>
Friend Class ParameterHelper

    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; all of its members are
    ''' Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Adds the primary key fields as parameters.
    ''' </summary>
    ''' <remarks>Used for deletes and updates.
    ''' </remarks>
    Shared Sub AddParametersPrimaryKeys(value As [Object], factory As IDatabaseTypesFactory, cmd As DbCommand, cols As IList(Of DatabaseColumn), sqlBuilder As ISqlBuilder, isDeleteOrUpdate As Boolean)

        If factory Is Nothing Then
            Throw New ArgumentNullException("factory")
        End If
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        If cmd Is Nothing Then
            Throw New ArgumentNullException("cmd")
        End If
        If sqlBuilder Is Nothing Then
            Throw New ArgumentNullException("sqlBuilder")
        End If
        If cols Is Nothing Then
            Throw New ArgumentNullException("cols")
        End If

        ' Holds the parameter for the row version read from the object; it is added after the loop
        ' so that it follows every key parameter.
        Dim prevParm As DbParameter = Nothing

        For x As Integer = 0 To cols.Count - 1

            Dim col As DatabaseColumn = cols(x)

            ' Only key and row-version columns take part; every other column in cols is skipped.
            If col.IsPrimaryKey OrElse col.IsRowVersion Then

                Dim val As Object = ObjectReflector.ObtainChangeTrackingPropertyValue(value, col.MappedPropertyName)

                ' A missing value becomes DBNull.Value so the parameter carries a database null.
                If val Is Nothing Then
                    val = DBNull.Value
                End If
                Dim propType As Type = col.PropertyInfo.PropertyType

                If col.IsRowVersion Then

                    ' When isDeleteOrUpdate is False, a row-version column adds no parameter at
                    ' all.
                    If isDeleteOrUpdate Then
                        'create a special parameter for the previous_row_version
                        If factory.DatabaseType = DatabaseType.DB2LUW Then
                            prevParm = factory.CreateParameter(cmd, "?", factory.PropertyTypeToDatabaseType(col))
                        Else
                            ' Outside DB2LUW the previous value gets the column's parameter name
                            ' plus "_prev"; for example, if CreateParameterName returns "@Ver" the
                            ' name is "@Ver_prev".
                            prevParm = factory.CreateParameter(cmd, sqlBuilder.CreateParameterName(col) & "_prev", factory.PropertyTypeToDatabaseType(col))
                        End If

                        prevParm.Value = val
                    End If
                Else

                    Dim parm As DbParameter
                    If factory.DatabaseType = DatabaseType.DB2LUW Then
                        parm = factory.CreateParameter(cmd, "?", factory.PropertyTypeToDatabaseType(col))
                    Else
                        parm = factory.CreateParameter(cmd, sqlBuilder.CreateParameterName(col), factory.PropertyTypeToDatabaseType(col))
                    End If
                    parm.Value = val

                    If factory.DatabaseType = DatabaseType.Oracle Then
                        Dim basicTypeName As String = Nothing
                        Dim useNullable As Boolean = False
                        ' Nullable`1 is the runtime name of Nullable(Of T), and its first generic
                        ' argument is the underlying type, so Nullable(Of Guid) yields "guid".
                        If propType.GetTypeInfo().Name = "Nullable`1" Then
                            'Note the backtick is (ascii 96)
                            basicTypeName = propType.GetTypeInfo().GenericTypeArguments(0).Name.ToLower
                            useNullable = True
                        Else
                            basicTypeName = propType.GetTypeInfo().Name.ToLower
                        End If

                        ' On Oracle a Guid is sent as the 16 bytes from ToByteArray.
                        If basicTypeName = "guid" AndAlso val IsNot Nothing Then
                            If useNullable Then
                                Dim guidText As String = val.ToString()
                                ' A null key arrives here as DBNull.Value, whose ToString is
                                ' empty, so the parameter keeps DBNull instead of failing to
                                ' parse.
                                If guidText.Length > 0 Then
                                    Dim guidValue As New Guid(guidText)
                                    parm.Value = guidValue.ToByteArray()
                                End If
                            Else
                                parm.Value = DirectCast(val, Guid).ToByteArray()
                            End If
                        End If

                    End If

                    If factory.DatabaseType = DatabaseType.DB2LUW Then
                        Dim basicTypeName As String = Nothing
                        If propType.GetTypeInfo().Name = "Nullable`1" Then
                            basicTypeName = propType.GetTypeInfo().GenericTypeArguments(0).Name.ToLower
                        Else
                            basicTypeName = propType.GetTypeInfo().Name.ToLower
                        End If
                        ' On DB2LUW a Guid is sent as its string text.
                        If basicTypeName = "guid" Then
                            If val IsNot Nothing Then
                                parm.Value = val.ToString()
                            End If
                        End If
                    End If

                    ' Enum properties are sent as their Int32 value. For a Nullable enum, BaseType
                    ' is ValueType, so it is not converted here.
                    If propType.GetTypeInfo().BaseType.Name.ToLower = "enum" Then
                        parm.Value = CInt(val)
                    End If

                    cmd.Parameters.Add(parm)
                End If
            End If
        Next

        ' Appending the previous row version last places it after every key parameter.
        If prevParm IsNot Nothing Then
            cmd.Parameters.Add(prevParm)
        End If


    End Sub


    ''' <summary>
    ''' Adds one input parameter per column. For a row-version column it then replaces the value
    ''' with a fresh one from the factory and writes that back to value, so the object holds the
    ''' version being saved.
    ''' </summary>
    Public Shared Sub AddParameters(value As [Object], factory As IDatabaseTypesFactory, cmd As DbCommand, cols As IList(Of DatabaseColumn), sqlBuilder As ISqlBuilder, allowIdentity As Boolean, isUpdate As Boolean, isInsert As Boolean)

        If factory Is Nothing Then
            Throw New ArgumentNullException("factory")
        End If
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        If cmd Is Nothing Then
            Throw New ArgumentNullException("cmd")
        End If
        If sqlBuilder Is Nothing Then
            Throw New ArgumentNullException("sqlBuilder")
        End If
        If cols Is Nothing Then
            Throw New ArgumentNullException("cols")
        End If

        Dim prevParm As DbParameter = Nothing

        Try

            For i As Integer = 0 To cols.Count - 1

                Dim col As DatabaseColumn = cols(i)

                ' With allowIdentity False, identity columns get no parameter.
                If allowIdentity OrElse Not col.IsIdentityColumn Then

                    Dim val As Object = ObjectReflector.ObtainChangeTrackingPropertyValue(value, col.MappedPropertyName)

                    ' On DB2LUW a missing value stays Nothing; on every other database it becomes
                    ' DBNull.Value.
                    If val Is Nothing Then
                        If factory.DatabaseType = DatabaseType.DB2LUW Then

                        Else
                            val = DBNull.Value
                        End If

                    End If

                    ' The PropertyInfo is looked up from the object once and cached on the column,
                    ' so later calls reuse it.
                    If col.PropertyInfo Is Nothing Then
                        col.PropertyInfo = ObjectReflector.ObtainPropertyInfo(value, col.MappedPropertyName)
                    End If

                    Dim propType As Type = col.PropertyInfo.PropertyType

                    'this thing can be a parameter
                    Dim parm As DbParameter

                    If factory.DatabaseType = DatabaseType.DB2LUW Then
                        parm = factory.CreateParameter(cmd, "?", factory.PropertyTypeToDatabaseType(col))
                    Else
                        parm = factory.CreateParameter(cmd, sqlBuilder.CreateParameterName(col), factory.PropertyTypeToDatabaseType(col))
                    End If
                    parm.Direction = ParameterDirection.Input
                    parm.Value = val

                    If factory.DatabaseType = DatabaseType.Oracle Then
                        Dim basicTypeName As String = Nothing
                        Dim useNullable As Boolean = False

                        If propType.GetTypeInfo().Name = "Nullable`1" Then
                            'ascii 096 ` this the "back tick"
                            useNullable = True
                            basicTypeName = propType.GetTypeInfo().GenericTypeArguments(0).Name.ToLower
                        Else
                            basicTypeName = propType.GetTypeInfo().Name.ToLower
                        End If

                        ' This is the same Guid-to-bytes conversion as for keys; a null
                        ' Nullable(Of Guid) stays DBNull because its text is empty.
                        If basicTypeName = "guid" AndAlso val IsNot Nothing Then
                            If useNullable Then
                                Dim guidText As String = val.ToString()
                                If guidText.Length > 0 Then
                                    Dim guidValue As New Guid(guidText)
                                    parm.Value = guidValue.ToByteArray()
                                End If
                            Else
                                parm.Value = DirectCast(val, Guid).ToByteArray()
                            End If
                        End If

                    End If

                    If factory.DatabaseType = DatabaseType.DB2LUW Then
                        Dim basicTypeName As String = Nothing
                        If propType.GetTypeInfo().Name = "Nullable`1" Then
                            basicTypeName = propType.GetTypeInfo().GenericTypeArguments(0).Name.ToLower
                        Else
                            basicTypeName = propType.GetTypeInfo().Name.ToLower
                        End If
                        If basicTypeName = "guid" Then
                            If val IsNot Nothing Then
                                parm.Value = val.ToString()
                            End If
                        End If
                    End If


                    If propType.GetTypeInfo().BaseType.Name.ToLower = "enum" Then
                        parm.Value = CInt(val)
                    End If

                    ' The parameter is added before its row-version value is replaced below. The
                    ' command holds this same DbParameter object, so the new value still reaches
                    ' it.
                    cmd.Parameters.Add(parm)

                    If col.IsRowVersion Then

                        ' On update, prevParm keeps the old value read from the object before it
                        ' is overwritten.
                        If isUpdate Then
                            If factory.DatabaseType = DatabaseType.DB2LUW Then
                                prevParm = factory.CreateParameter(cmd, "?", factory.PropertyTypeToDatabaseType(col))
                            Else
                                prevParm = factory.CreateParameter(cmd, sqlBuilder.CreateParameterName(col) & "_prev", factory.PropertyTypeToDatabaseType(col))
                            End If
                            prevParm.Value = val
                            prevParm.Direction = ParameterDirection.Input
                        End If

                        ' Every row-version column gets a new value built from the factory's
                        ' current time, whatever the object held.
                        parm.Value = factory.CreateRowVersion(factory.ObtainCurrentDateTime())

                        ' An OracleTimeStampLTZ value is turned into a Date through its text
                        ' before it is stored on the property. If parsing fails, TryParse leaves
                        ' Date's default value, and that default is written.
                        If parm.Value.GetType().Name = "OracleTimeStampLTZ" Then
                            Dim rowVersionDate As Date
                            Date.TryParse(parm.Value.ToString, rowVersionDate)
                            col.PropertyInfo.SetValue(value, rowVersionDate)
                        Else
                            col.PropertyInfo.SetValue(value, parm.Value)
                        End If

                    End If

                End If

            Next

            If prevParm IsNot Nothing Then
                cmd.Parameters.Add(prevParm)
            End If

        Catch ex As Exception
            Throw
        End Try


    End Sub


End Class
