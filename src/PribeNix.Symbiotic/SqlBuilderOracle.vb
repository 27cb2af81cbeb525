Imports System.Text

''' <summary>
''' Oracle variant of the SQL Server builder. Placeholders are ":x" plus the property name. Identity
''' values come from a named sequence, reserved names are double-quoted, and the new id is returned
''' through ":ID".
''' </summary>
<CLSCompliant(True)> Public Class SqlBuilderOracle
    Inherits SqlBuilderSqlServer

    ''' <param name="factory"></param>
	Public Sub New(ByVal factory As IDatabaseTypesFactory)
		MyBase.New(factory)
	End Sub


	''' <param name="value">The type to create an insert for</param>
	''' <remarks></remarks>
	Public Overrides Function CreateInsert(ByVal value As Type) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value", "SqlBuilderOracle.CreateInsert")
        End If

        'Instantoate an instance of the type

        Dim instance As Object
		instance = Activator.CreateInstance(value)

        'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

        'Obtain the table name

		Dim tableName As String

        ' The write table name is upper-cased here; the select uses the mapper's read name as
        ' given.
        tableName = m.ObtainWriteTableName(instance).ToUpper

		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)

		cols = m.ObtainColumns(instance)

        'Extract the sql representing the columns

        Dim colSql As String

        ' True keeps the identity column in the column list, because its value is produced by the
        ' sequence in CreateColumnParameters.
        colSql = CreateColumnNamesSql(cols, True)

        ' Obtain valid sql for the parameters for each column

        Dim colInsertSql As String

        ' The values list is built with allowIdentity True, so it lines up position by position
        ' with the column list above.
        colInsertSql = CreateColumnInsertParameters(cols, instance)

        ' Create an empty string builder
        Dim result As New Text.StringBuilder

        'Build the insert statement
        result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

        Dim identityColumn As DatabaseColumn

        identityColumn = m.ObtainIdentityColumn(cols)

        If identityColumn IsNot Nothing Then
            ' The caller must bind an output parameter named ID to receive the new identity value.
            AppendIdentityColumnSelectOracle(result, identityColumn.DatabaseColumnName)
        End If


        Return result.ToString
    End Function

	''' <param name="value">The type to create an insert for</param>
	''' <remarks></remarks>
	Public Overrides Function CreateInsertTrack(ByVal value As Object) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value", "SqlBuilderSqlServer.CreateInsert")
		End If

        ' Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()


		'Obtain the table name

		Dim tableName As String
		tableName = m.ObtainWriteTableName(value)


		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(value)


		'Extract the sql representing the columns

		Dim colSql As String

		colSql = CreateColumnNamesSql(cols, True)


		' Obtain valid sql for the parameters for each column

		Dim colInsertSql As String

		colInsertSql = CreateColumnInsertParameters(cols, value)


		' Create an empty string builder
		Dim result As New StringBuilder

		'Build the insert statement
		result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

		Dim identityColumn As DatabaseColumn
		identityColumn = m.ObtainIdentityColumn(cols)

		If identityColumn IsNot Nothing Then
			AppendIdentityColumnSelectOracle(result, identityColumn.DatabaseColumnName)
		End If

		Return result.ToString
	End Function

    ''' <param name="builder">The string builder to append to</param>
    ''' <param name="columnName">The column name to obtain the identity value from</param>
    ''' <remarks></remarks>
	Protected Sub AppendIdentityColumnSelectOracle(ByVal builder As StringBuilder, ByVal columnName As String)
		' For column ORDER_ID this appends " returning ORDER_ID into :ID".
		builder.Append(" returning " & columnName & " into :ID")
	End Sub

    ''' <param name="columns"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
	Protected Overrides Function CreateColumnInsertParameters(ByVal columns As IList(Of DatabaseColumn), _
	ByVal value As Object) As String
		If columns Is Nothing Then
			Throw New ArgumentNullException("columns")
		End If

		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If

		Dim r As New StringBuilder

		r.Append(" ( ")

		Dim colParams As String

		' Column and value lists must apply the same identity and read-only filters in the same
		' order, or values land in the wrong columns.
		colParams = CreateColumnParameters(columns, value, True)


		r.Append(colParams)

		r.Append(" ) ")

		Return r.ToString()
	End Function


    ''' <param name="columns"></param>
    ''' <param name="value"></param>
    ''' <param name="allowIdentity"></param>
    ''' <remarks></remarks>
	Protected Overrides Function CreateColumnParameters(ByVal columns As IList(Of DatabaseColumn), ByVal value As Object, ByVal allowIdentity As Boolean) As String
		If columns Is Nothing Then
			Throw New ArgumentNullException("columns")
		End If

		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If

		'Is this a change tracking object?

		Dim track As Boolean

		' A change-tracking adapter gets a bound placeholder for its identity column instead of
		' sequence nextval.
		If TypeOf value Is IChangeTrackingAdapter Then
			track = True
		End If


		Dim sb As New StringBuilder


		Dim count As Integer


		For i As Integer = 0 To columns.Count - 1

			'Obtain the column

			Dim col As DatabaseColumn = columns(i)

			'For each column
			If (allowIdentity Or Not col.IsIdentityColumn) Then


				' Read-only columns are skipped, matching the column list, which never includes
				' read-only fields for inserts.
				If Not col.IsReadOnlyColumn Then

					' Only when this is not a change-tracking object is the identity value taken
					' from the column's sequence.
					If col.IsIdentityColumn And Not track Then

						'Create sql for the value that uses sequence

						If count > 0 Then sb.Append(", ")

						' An identity column without a sequence name cannot be filled, so this
						' raises DatabaseSequenceNotFoundException naming the type and column.
						If String.IsNullOrEmpty(col.SequenceName) Then
							Throw New DatabaseSequenceNotFoundException("No sequence specified for type: " & value.GetType.FullName & " and column: " & col.DatabaseColumnName)
						End If

						' For sequence SEQ_ORDERS this emits "SEQ_ORDERS.nextval ".
						sb.Append(col.SequenceName)

						sb.Append(".nextval ")

						count += 1


					Else
						'Dont do custome sequence stuff if its an identity column
						'Create sql for the regular value

						If count > 0 Then sb.Append(", ")

						sb.Append(CreateSqlParameterName(col))

						count += 1

					End If

				End If

			End If

		Next

		Return sb.ToString()
	End Function

    ''' <param name="columnName">The database column name to work with</param>
    ''' <remarks></remarks>
	Protected Overrides Function ObtainReservedNameSafeColumnName(ByVal columnName As String) As String
		If CheckIsReservedName(columnName) Then
			' The name is quoted exactly as passed in, and Oracle treats quoted identifiers as
			' case-sensitive.
			Return """" & columnName & """"
		Else
			Return columnName
		End If
	End Function

    ''' <param name="columnName">The db column name to check for reserverdness</param>
    ''' <remarks></remarks>
	Protected Overrides Function CheckIsReservedName(ByVal columnName As String) As Boolean
		If columnName Is Nothing Then
			Return False
		End If

		' The name is trimmed and lower-cased before matching, so " Date " counts as reserved. A
		' Nothing name is never reserved.
		Dim column As String = columnName.Trim.ToLower
		If column = "close" Then
			Return True
		ElseIf column.ToLower = "date" Then
			Return True
		ElseIf column.ToLower = "number" Then
			Return True
		Else
			Return False
		End If
	End Function


    ''' <param name="columns"></param>
    ''' <param name="allowIdentity">True to include identity fields (e.g, during an insert operaton)</param>
    ''' <param name="includeReadOnlyFields">True to include read only fields</param>
    ''' <remarks></remarks>
	Protected Overrides Function CreateColumnNamesSqlBare(ByVal columns As IList(Of DatabaseColumn), ByVal allowIdentity As Boolean, ByVal includeReadOnlyFields As Boolean) As String
		If columns Is Nothing Then
			Throw New ArgumentNullException("columns")
		End If
		Dim sb As New StringBuilder
		Dim count As Integer
		For i As Integer = 0 To columns.Count - 1
			'Obtain the column
			Dim col As DatabaseColumn = columns(i)

			'For each column
			If (allowIdentity Or Not col.IsIdentityColumn) Then

				'Exclude readonly columns (e.g rowversion)

				If Not (col.IsReadOnlyColumn And Not includeReadOnlyFields) Then

					If count > 0 Then sb.Append(", ")

					sb.Append(ObtainReservedNameSafeColumnName(col.DatabaseColumnName))
					count += 1

				End If

			End If

		Next

		Return sb.ToString()
	End Function

	''' <param name="value"></param>
	''' <remarks></remarks>
	Public Overrides Function CreateSqlParameterName(ByVal value As DatabaseColumn) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If
        ' For property Id the placeholder is ":xId". CreateParameterName must return the same name
        ' without the colon.
        Return ":x" & value.MappedPropertyName
    End Function

	''' <param name="value"></param>
	''' <remarks></remarks>
	Public Overrides Function CreateParameterName(ByVal value As DatabaseColumn) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If
        ' This is the name the parameter is added under; it must equal CreateSqlParameterName
        ' without its leading colon.
        Return "x" & value.MappedPropertyName
    End Function

    ''' <param name="id">A value representing the id of the object to build the select with</param>
    ''' <remarks></remarks>
	Public Overrides Function CreateItemSelect(ByVal factory As IDatabaseTypesFactory, ByVal value As Type, ByVal id As Object) As ISqlQuery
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

		sb.Append(CreateColumnNamesSqlBare(dbColumns, True, True))

        sb.Append(" from ")

        sb.Append(tableName)

        ' A type without a primary key raises DatabasePrimaryKeyColumnNotFoundException before any
        ' query object is created.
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

        'For each primary key, add there parameters

		For i As Integer = 0 To dbPriKeys.Count - 1

			Dim col As DatabaseColumn
			col = dbPriKeys(i)

            'For each primary key value

            If col.IsPrimaryKey Then
				' id must not be Nothing, because its type is read here. A Guid id is bound as its
				' 16-byte ToByteArray form; other ids are bound unchanged.
				If id.GetType.Name.ToLower = "guid" Then
					result.CreateAndAddParameter(factory, factory.PropertyTypeToDatabaseType(col), CreateParameterName(col), CType(id, Guid).ToByteArray())
				Else
					result.CreateAndAddParameter(factory, factory.PropertyTypeToDatabaseType(col), CreateParameterName(col), id)

				End If
			End If

		Next

        Return result

    End Function

End Class
