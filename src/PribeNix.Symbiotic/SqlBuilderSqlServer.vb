Imports System.Text

''' <summary>
''' Helper class designed to build ISQL for SQLSERVER based database providers .. Feel free to create new SQL builders for other database providers.
''' </summary>
''' 
<CLSCompliant(True)> Public Class SqlBuilderSqlServer
    Implements ISqlBuilder

    ''' <summary>
    ''' The factory
    ''' </summary>
    ''' 
    Private m_factory As IDatabaseTypesFactory

    ''' <summary>
    ''' Creates a new SqlBuilder
    ''' </summary>
    ''' 
    ''' <param name="factory">The factory to use</param>
    ''' 
    Public Sub New(ByVal factory As IDatabaseTypesFactory)
        ' The factory is stored without a check. A Nothing factory fails on the first
        ' CreateObjectMapper call.
        m_factory = factory
    End Sub

	''' <summary>
	''' The factory
	''' </summary>
	''' 
	Protected Friend ReadOnly Property Factory() As IDatabaseTypesFactory
		Get
			Return m_factory
		End Get
	End Property

    ''' <param name="columns">A list of columns to create the selection sql for.</param>
    ''' <remarks></remarks>
	Public Function CreateColumnsSelectionSql(ByVal columns As IList(Of DatabaseColumn)) As String Implements ISqlBuilder.CreateColumnsSelectionSql
		If columns Is Nothing Then
			Throw New ArgumentNullException("columns")
		End If

		Dim result As New StringBuilder
		' The result is padded with spaces on both sides so it can be concatenated directly.
		result.Append(" ")

		Dim count As Integer

		For i As Integer = 0 To columns.Count - 1

			Dim col As DatabaseColumn = columns(i)

			' Columns are separated by ", " plus a newline. For A and B the result is " A, "
			' newline "B ".
			If count > 0 Then
				result.Append(", ")
				result.Append(Environment.NewLine)
			End If

			result.Append(ObtainReservedNameSafeColumnName(col.DatabaseColumnName))

			count += 1
		Next

		result.Append(" ")

		Return result.ToString
	End Function


	''' <param name="value">The type to create an Update for</param>
	''' <remarks></remarks>
	Public Function CreateDelete(ByVal value As Type) As String Implements ISqlBuilder.CreateDelete
		If value Is Nothing Then
			Throw New ArgumentNullException("value", "SQLBuilderANSI.CreateDelete")
		End If

		'Instantoate an instance of the type

		Dim instance As Object
		' Activator.CreateInstance needs a public parameterless constructor; the instance is only
		' used to read mapping details.
		instance = Activator.CreateInstance(value)

		'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()


		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(instance)

		'Get the list of primary keys

		Dim pks As IList(Of DatabaseColumn)
		pks = m.ObtainPrimaryKeyColumns(instance)


		'Create an empty string builder

		Dim result As New StringBuilder


		'Build the update statement

		result.Append(" Delete from " & tableName)
		' The row version condition starts with " and", so it must be appended after the primary
		' key clause.
		AppendUpdateWhereClause(result, pks)


		' do we have a rowversion column. If so, we can modify it to include it in the delete

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(instance)

		Dim rowVersion As DatabaseColumn

		' Only the first column flagged IsRowVersion is used. When a row version exists, the
		' delete only matches if the row is unchanged since it was read.
		rowVersion = ObtainRowVersionColumn(cols)

		If rowVersion IsNot Nothing Then
			AppendWhereRowVersion(result, rowVersion)
		End If

		Return result.ToString

	End Function

    ''' <param name="value">The type to create an insert for</param>
    ''' <remarks></remarks>
    Public Overridable Function CreateInsert(ByVal value As Type) As String Implements ISqlBuilder.CreateInsert
        If value Is Nothing Then
            Throw New ArgumentNullException("value", "SqlBuilderSqlServer.CreateInsert")
        End If

        'Instantoate an instance of the type

        Dim instance As Object
		instance = Activator.CreateInstance(value)

        'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(instance)

		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(instance)

		'Extract the sql representing the columns

		Dim colSql As String
		' False excludes the identity column from the column list, matching
		' CreateColumnInsertParameters, which also passes False.
		colSql = CreateColumnNamesSql(cols, False)

		' Obtain valid sql for the parameters for each column

		Dim colInsertSql As String
		colInsertSql = CreateColumnInsertParameters(cols, instance)


		' Create an empty string builder
		Dim result As New StringBuilder
		'Build the insert statement
		result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

		' SCOPE_IDENTITY is appended only when the mapper finds an identity column.
		If (m.ObtainIdentityColumn(cols)) IsNot Nothing Then
			AppendIdentityColumnSelect(result)
		End If

		Return result.ToString
	End Function

    ''' <param name="value">The POCO to create an insert for</param>
    ''' <remarks></remarks>
    Public Overridable Function CreateInsertTrack(ByVal value As Object) As String Implements ISqlBuilder.CreateInsertTrack

        If value Is Nothing Then
            Throw New ArgumentNullException("value", "SqlBuilderSqlServer.CreateInsert")
        End If

        'Instantoate an instance of the type

        Dim instance As Object
		' The given object is used rather than a fresh instance, so the mapper reads this object's
		' own mapping.
		instance = value
		'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(instance)

		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(instance)

		'Extract the sql representing the columns

		Dim colSql As String
		colSql = CreateColumnNamesSql(cols, False)

		' Obtain valid sql for the parameters for each column

		Dim colInsertSql As String
		colInsertSql = CreateColumnInsertParameters(cols, instance)

		' Create an empty string builder
		Dim result As New StringBuilder
		'Build the insert statement
		result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

		If (m.ObtainIdentityColumn(cols)) IsNot Nothing Then
			AppendIdentityColumnSelect(result)
		End If

		Return result.ToString
    End Function

    ''' <param name="value">The type to create an Update for</param>
    ''' <remarks></remarks>
    Public Overridable Function CreateUpdate(ByVal value As Type) As String Implements ISqlBuilder.CreateUpdate

        If value Is Nothing Then
            Throw New ArgumentNullException("value", "SQLBuilderANSI.CreateUpdate")
        End If

        'Instantoate an instance of the type

		Dim instance As Object
		instance = Activator.CreateInstance(value)

        'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(instance)

		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(instance)


        'Create an empty string builder

        Dim result As New StringBuilder

        'Build the update statement
        result.Append(" Update " & tableName)

		Dim count As Integer
		For i As Integer = 0 To cols.Count - 1

			Dim col As DatabaseColumn = cols(i)

			' Identity, read-only and primary key columns are never set. The keys go into the
			' where clause instead.
			If Not col.IsIdentityColumn AndAlso Not col.IsReadOnlyColumn AndAlso Not col.IsPrimaryKey Then

				' " Set " is written once, before the first assignable column. If no column
				' qualifies, no Set clause is written at all.
				If count = 0 Then
					result.Append(" Set ")
				End If

				If count > 0 Then
					result.Append(", ")
					result.Append(Environment.NewLine)
				End If

				' For example: " Update Orders Set Name = @Name, " newline "Qty = @Qty where Id =
				' @Id".
				result.Append(ObtainReservedNameSafeColumnName(col.DatabaseColumnName))
				result.Append(" = ")
				result.Append(CreateSqlParameterName(col))

				count += 1

			End If

		Next


		'Get a list of the primary keys

		Dim pks As IList(Of DatabaseColumn)
		pks = m.ObtainPrimaryKeyColumns(instance)

		' Keys are read from the instance again here, and the where clause is appended after all
		' Set assignments.
		AppendUpdateWhereClause(result, pks)

		Dim rowVersion As DatabaseColumn

		' With a row version present, an update of a changed row matches zero rows.
		rowVersion = ObtainRowVersionColumn(cols)

		If rowVersion IsNot Nothing Then
			AppendWhereRowVersion(result, rowVersion)
		End If

		Return result.ToString
	End Function


    ''' <param name="builder">The sql string builder that is being used</param>
    ''' <param name="primaryKeyColumns">A collection of DTOMemberProperty that represent the primary keys to associate with the update</param>
    ''' <remarks></remarks>
	Private Sub AppendUpdateWhereClause(ByVal builder As StringBuilder, _
    ByVal primaryKeyColumns As IList(Of DatabaseColumn))

		builder.Append(" where ")


		Dim count As Integer

		For i As Integer = 0 To primaryKeyColumns.Count - 1
            Dim prop As DatabaseColumn = primaryKeyColumns(i)

            ' Entries not flagged IsPrimaryKey are skipped. The remaining keys are joined with a
            ' newline and " and ".
            If prop.IsPrimaryKey Then
                'Append an and clause

				If count > 0 Then
					builder.Append(Environment.NewLine)
					builder.Append(" and ")

				End If
                builder.Append(ObtainReservedNameSafeColumnName(prop.DatabaseColumnName))
                builder.Append(" = ")
                builder.Append(CreateSqlParameterName(prop))
                count += 1

            End If

        Next

    End Sub

	''' <param name="builder">The sql string builder that is being used</param>
	''' <param name="rowVersion">The database column which represents the rowversion of the table</param>
	''' <remarks></remarks>
	Protected Overridable Sub AppendWhereRowVersion(ByVal builder As StringBuilder, ByVal rowVersion As DatabaseColumn)

		If builder Is Nothing Then Throw New ArgumentNullException("builder")
		If rowVersion Is Nothing Then Throw New ArgumentNullException("rowVersion")

		'Append an and clause
		builder.Append(" and ")
		builder.Append(rowVersion.DatabaseColumnName)
		builder.Append(" = ")
		' The earlier row version is bound under the placeholder plus "_prev", e.g.
		' "@RowVersion_prev", and the caller must supply it under that name.
		builder.Append(CreateSqlParameterName(rowVersion) & "_prev")

	End Sub

	''' <param name="cols">The list of columns to find a rowversion column from</param>
	''' <remarks></remarks>
	Private Shared Function ObtainRowVersionColumn(ByVal cols As IList(Of DatabaseColumn)) As DatabaseColumn

		' Returns the first row version column, or Nothing when the list has none.
		For i As Integer = 0 To cols.Count - 1

			Dim col As DatabaseColumn = cols.Item(i)
			If col.IsRowVersion Then
				Return col
			End If

		Next

		Return Nothing

	End Function

    ''' <param name="builder">The sql string builder that is being used</param>
    ''' <param name="primaryKeyColumns">A collection of DTOMemberProperty that represent the primary keys to associate with the update</param>
    ''' <remarks></remarks>
    Protected Sub AppendItemSelectWhereClause(ByVal builder As StringBuilder, _
    ByVal primaryKeyColumns As IList(Of DatabaseColumn))

        builder.Append(" where ")

		Dim temp As ISqlValueAppender = Factory.CreateSqlAppender

		Dim count As Integer

		For i As Integer = 0 To primaryKeyColumns.Count - 1

            Dim prop As DatabaseColumn = primaryKeyColumns(i)
            If prop.IsPrimaryKey Then

				If count > 0 Then
					builder.Append(Environment.NewLine)
					builder.Append(" and ")
				End If

                builder.Append(ObtainReservedNameSafeColumnName(prop.DatabaseColumnName))
                builder.Append(" = ")
                ' The placeholder comes from CreateSqlParameterName, while CreateItemSelect adds
                ' the parameter by CreateParameterName; the two names must stay in step.
                builder.Append(CreateSqlParameterName(prop))
                count += 1

            End If

        Next

    End Sub

	''' <param name="value">The type to create an Update for</param>
	''' <remarks></remarks>
	Public Overridable Function CreateItemExist(ByVal value As Object) As String

		' Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(value)

		'Obtian the list of primary keys

		Dim pks As IList(Of DatabaseColumn)
		' Keys and table come from the given instance; value must be a mapped object, not a Type.
		pks = m.ObtainPrimaryKeyColumns(value)

		'Obtain the list of columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(value)

		Dim sql As String
		sql = CreateItemExist(pks, tableName, value)

		Dim s As New StringBuilder(sql)


		sql = s.ToString

		Return sql

	End Function

    ''' <param name="primaryKeyColumns">A collection of DTOMemberProperty that represent the primary keys to associate with the update</param>
    ''' <param name="tableName">The table name to update</param>
    ''' <param name="value">An instance of the type that is being created. Used to extract the name of the type for exceotion handling.</param>
    ''' <remarks></remarks>
	Protected Overridable Function CreateItemExist(ByVal primaryKeyColumns As IList(Of DatabaseColumn), _
    ByVal tableName As String, _
    ByVal value As Object) As String

		If primaryKeyColumns Is Nothing Then Throw New ArgumentNullException("primaryKeyColumns")
		If tableName Is Nothing Then Throw New ArgumentNullException("tableName")
		If value Is Nothing Then Throw New ArgumentNullException("value")

		Dim sql As String
		Dim sb As StringBuilder

		sb = New StringBuilder
		' With all key columns matched, the count is 0 or 1 for a unique key.
		sb.Append(" Select count(*) from ")
		sb.Append(tableName)

		' Without primary keys there is no way to identify the row, so this throws before any
		' where clause is written.
		If primaryKeyColumns.Count = 0 Then
			Throw New DatabasePrimaryKeyColumnNotFoundException("Object of type " & value.GetType.FullName & " must have a primary key column defined. see: DatabaseColumnAttribute ")
		Else
			AppendUpdateWhereClause(sb, primaryKeyColumns)
		End If

		sql = sb.ToString

		Return sql

	End Function


	''' <param name="factory">The database type factory to pass to the sql query</param>
	''' <param name="value">The type of POCO to select</param>
	''' <param name="id">The id of the POCO to be selected</param>
	''' <remarks></remarks>
	Public Overridable Function CreateItemSelect(ByVal factory As IDatabaseTypesFactory, _
	ByVal value As Type, _
	ByVal id As Decimal) As ISqlQuery Implements ISqlBuilder.CreateItemSelect

		' The Decimal and Guid overloads box the id and share the Object overload.
		Return CreateItemSelect(factory, value, CType(id, Object))

	End Function

	''' <param name="factory">The database type factory to pass to the sql query</param>
	''' <param name="value">The type of POCO to select</param>
	''' <param name="id">The id of the POCO to be selected</param>
	''' <remarks></remarks>
	Public Overridable Function CreateItemSelect(ByVal factory As IDatabaseTypesFactory, ByVal value As Type,
	ByVal id As Guid) As ISqlQuery Implements ISqlBuilder.CreateItemSelect

		Return CreateItemSelect(factory, value, CType(id, Object))

	End Function

	''' <param name="factory">The database type factory to pass to the sql query</param>
	''' <param name="value">The type of POCO to select</param>
	''' <param name="id">The id of the POCO to be selected</param>
	''' <remarks></remarks>
	Public Overridable Function CreateItemSelect(ByVal factory As IDatabaseTypesFactory, _
     ByVal value As Type, ByVal id As Object) As ISqlQuery Implements ISqlBuilder.CreateItemSelect

        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If

        ' Mapper

        Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

        ' Instantiate

        Dim instance As Object
        instance = Activator.CreateInstance(value)

        'Table name

        Dim tableName As String
		tableName = m.ObtainReadTableName(instance)

        'Columns

        Dim dbColumns As IList(Of DatabaseColumn)
		dbColumns = m.ObtainColumns(instance)

        'Primary Keys

        Dim dbPriKeys As IList(Of DatabaseColumn)
		dbPriKeys = m.ObtainPrimaryKeyColumns(dbColumns)

        'Sql Builder

        Dim sb As StringBuilder
        sb = New StringBuilder

        sb.Append(" Select ")

        ' Identity and read-only columns are both selected, so generated values and row versions
        ' are read back.
        sb.Append(CreateColumnNamesSqlBare(dbColumns, True, True))

        sb.Append(" from ")

        sb.Append(tableName)

        If dbPriKeys.Count = 0 Then
            Throw New DatabasePrimaryKeyColumnNotFoundException("Object of type " & value.FullName & " must have a primary key column defined. see: DatabaseColumnAttribute ")
        Else
            AppendItemSelectWhereClause(sb, dbPriKeys)
        End If

        'Parameters

        Dim cmdText As String
        cmdText = sb.ToString

        Dim result As ISqlQuery
		result = factory.CreateSqlQuery(cmdText, "SqlBuilderSqlServer.CreateItemSelect")
		result.ShouldPerformValidation = False

		For i As Integer = 0 To dbPriKeys.Count - 1

			Dim col As DatabaseColumn = dbPriKeys(i)
			If col.IsPrimaryKey Then
				' The single id is bound to each primary key column under its CreateParameterName
				' name.
				result.CreateAndAddParameter(factory, factory.PropertyTypeToDatabaseType(col), CreateParameterName(col), id)

			End If

		Next

		Return result

	End Function

	''' <param name="columns">The list of columns to create sql for</param>
	''' <param name="allowIdentity">True to include identity fields (e.g for an update scenario), false to exclude them (e.g for an insert scenario)</param>
	''' <remarks></remarks>
	Protected Overridable Function CreateColumnNamesSql(ByVal columns As IList(Of DatabaseColumn), ByVal allowIdentity As Boolean) As String

		Dim result As New StringBuilder
		result.Append(" ( ")

		Dim res As String
		' Read-only columns are always excluded from insert column lists.
		res = CreateColumnNamesSqlBare(columns, allowIdentity, False)

		result.Append(res)

		result.Append(" ) ")

		Return result.ToString

	End Function

	''' <param name="columns">The list of columns to create sql for</param>
	''' <param name="allowIdentity">True to include identity fields (e.g for an update scenario), false to exclude them (e.g for an insert scenario)</param>
	''' <remarks></remarks>
	Protected Overridable Function CreateColumnNamesSqlBare(ByVal columns As IList(Of DatabaseColumn), ByVal allowIdentity As Boolean, ByVal includeReadOnlyFields As Boolean) As String

		If columns Is Nothing Then Throw New ArgumentNullException("columns")

		Dim sb As New StringBuilder()

		Dim count As Integer

		For i As Integer = 0 To columns.Count - 1

			'Obtain the column

			Dim col As DatabaseColumn = columns(i)

			'For each column
			If (allowIdentity Or Not col.IsIdentityColumn) Then

				'Exclude readonly columns (e.g rowversion)

				If Not (col.IsReadOnlyColumn And Not includeReadOnlyFields) Then

					' The separator is written only between entries, so an empty list yields an
					' empty string.
					If count > 0 Then sb.Append(", ")

					sb.Append(ObtainReservedNameSafeColumnName(col.DatabaseColumnName))
					count += 1

				End If

			End If

		Next

		Return sb.ToString()

	End Function

    ''' <param name="builder">The string builder to append to</param>
    ''' <remarks></remarks>
	Protected Overridable Sub AppendIdentityColumnSelect(ByVal builder As StringBuilder)

		If builder Is Nothing Then
			Throw New ArgumentNullException("builder")
		End If

		' SCOPE_IDENTITY() returns the last identity generated in the current scope, so identities
		' inserted by triggers do not affect it. The alias id names the result column.
		builder.Append(";Select SCOPE_IDENTITY() as id")
	End Sub

	''' <param name="columnName">The database column name to work with</param>
	''' <remarks></remarks>
	Protected Overridable Function ObtainReservedNameSafeColumnName(ByVal columnName As String) As String Implements ISqlBuilder.ObtainReservedNameSafeColumnName
		If CheckIsReservedName(columnName) Then
			' SQL Server brackets reserved names, e.g. "date" becomes "[date]".
			Return "[" & columnName & "]"
		Else
			Return columnName
		End If
	End Function

	''' <param name="columnName">The db column name to check for reserverdness</param>
	''' <remarks></remarks>
	Protected Overridable Function CheckIsReservedName(ByVal columnName As String) As Boolean
		If columnName Is Nothing Then
			Return False
		End If

		' Matching ignores surrounding spaces and case; Nothing is never reserved.
		Dim column As String = columnName.Trim.ToLower
		If column = "close" Then
			Return True
		ElseIf column = "date" Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <param name="columns">The list of columns to create insert values for</param>
	''' <param name="value">The value to be inserted</param>
	''' <remarks></remarks>
	Protected Overridable Function CreateColumnInsertParameters(ByVal columns As IList(Of DatabaseColumn), ByVal value As Object) As String

		If columns Is Nothing Then Throw New ArgumentNullException("columns")

		If value Is Nothing Then Throw New ArgumentNullException("value")

		Dim result As New StringBuilder

		result.Append(" ( ")

		Dim res As String

		' False excludes identity columns, matching CreateColumnNamesSql(cols, False) in the base
		' inserts.
		res = CreateColumnParameters(columns, value, False)

		result.Append(res)

		result.Append(" ) ")

		Return result.ToString
	End Function

	''' <param name="columns">The list of columns to create insert values for</param>
	''' <param name="value">The value to be inserted</param>
	''' <remarks></remarks>
	Protected Overridable Function CreateColumnParameters(ByVal columns As IList(Of DatabaseColumn), ByVal value As Object, ByVal allowIdentity As Boolean) As String

		If columns Is Nothing Then Throw New ArgumentNullException("columns")

		If value Is Nothing Then Throw New ArgumentNullException("value")

		Dim sb As New StringBuilder

		Dim count As Integer

		For i As Integer = 0 To columns.Count - 1

			'Obtain the column
			Dim col As DatabaseColumn = columns(i)

			'For each column
			If (allowIdentity Or Not col.IsIdentityColumn) Then
				'Exclude readonly columns (e.g rowversion)

				If Not col.IsReadOnlyColumn Then

					' Values are only separated by commas, so their order follows the column list
					' exactly.
					If (count > 0) Then sb.Append(", ")

					sb.Append(CreateSqlParameterName(col))

					count += 1

				End If

			End If

		Next

		Return sb.ToString()

	End Function

	''' <param name="value">The table you wish to create the parameter name for</param>
	''' <remarks></remarks>
	Public Overridable Function CreateSqlParameterName(ByVal value As DatabaseColumn) As String Implements ISqlBuilder.CreateSqlParameterName
		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If
		' The placeholder is built from the mapped property name, not the column name. For
		' example, property Qty gives "@Qty".
		Return "@" & value.MappedPropertyName
	End Function

	''' <param name="value">The database column to create the parameter name for</param>
	''' <remarks></remarks>
	Public Overridable Function CreateParameterName(ByVal value As DatabaseColumn) As String Implements ISqlBuilder.CreateParameterName
		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If
		' This is the bare name without "@", used when adding parameters to a query.
		Return value.MappedPropertyName
	End Function

    ''' <summary>
    ''' Returns a new instance of a mapper
    ''' </summary>
    ''' 
    ''' <returns>A IMapper</returns>
    ''' 
    ''' <remarks></remarks>
    Protected Overridable Function CreateObjectMapper() As IObjectDatabaseMapper
        ' Each call asks the factory for a new mapper.
        Return m_factory.CreateObjectDatabaseMapper()
    End Function


End Class
