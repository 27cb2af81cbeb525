Imports System.Text

''' <summary>
''' PostgreSQL variant. Placeholders are ":" plus the property name, the new identity is read back
''' with a returning clause, and no column name is treated as reserved.
''' </summary>
Public Class SqlBuilderPostgresSql
	Inherits SqlBuilderSqlServer

	''' <param name="factory">The database type factory</param>

	Public Sub New(ByVal factory As IDatabaseTypesFactory)
		MyBase.New(factory)
	End Sub

    ''' <param name="builder">The string builder to append to</param>
    ''' <param name="col">The column to use as the id column</param>
    ''' <remarks></remarks>
    Protected Overridable Sub AppendIdentityColumnSelectPostgreSql(ByVal builder As StringBuilder, ByVal col As DatabaseColumn)
        If builder Is Nothing Then
            Throw New ArgumentNullException("builder")
        End If


        ' col must not be Nothing. For column ID this appends " returning ID As id", so the
        ' identity comes back as a result column named id.
        builder.Append(" returning " & col.DatabaseColumnName & " As id")
    End Sub


    ''' <param name="columnName">The database column name to work with</param>
    ''' <remarks></remarks>
    Protected Overrides Function ObtainReservedNameSafeColumnName(ByVal columnName As String) As String
        If CheckIsReservedName(columnName) Then
            Return "'" & columnName & "'"
        Else
            Return columnName
        End If
    End Function

    ''' <param name="columnName">The db column name to check for reserverdness</param>
    ''' <remarks></remarks>
    Protected Overrides Function CheckIsReservedName(ByVal columnName As String) As Boolean
        ' Always False, so ObtainReservedNameSafeColumnName never adds quotes for this provider.
        Return False

    End Function


	Public Overrides Function CreateInsert(ByVal value As Type) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value", "SqlBuilderPostgresSql.CreateInsert")
		End If

        'Instantoate an instance of the type

        Dim instance As Object
		instance = Activator.CreateInstance(value)

        'Obtain a mapper to help out

		Dim m As IObjectDatabaseMapper
		m = CreateObjectMapper()

        'Obtain the table name

		Dim tableName As String
		' The table name is upper-cased for this insert only.
		tableName = m.ObtainWriteTableName(instance).ToUpper

		'Get a list of the columns

		Dim cols As IList(Of DatabaseColumn)
		cols = m.ObtainColumns(instance)


		'Extract the sql representing the columns

		Dim colSql As String
		' False leaves the identity column out. The inherited value list also excludes it, so the
		' database assigns the value.
		colSql = CreateColumnNamesSql(cols, False)


		' Obtain valid sql for the parameters for each column

		Dim colInsertSql As String
		colInsertSql = CreateColumnInsertParameters(cols, instance)


		' Create an empty string builder
		Dim result As New StringBuilder

		'Build the insert statement
		result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

		Dim identityColumn As DatabaseColumn
		identityColumn = m.ObtainIdentityColumn(cols)

        If identityColumn IsNot Nothing Then
            ' The returning clause is appended only when the mapper reports an identity column.
            AppendIdentityColumnSelectPostgreSql(result, identityColumn)
        End If

        Return result.ToString
    End Function

	Public Overrides Function CreateInsertTrack(ByVal value As Object) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value", "SqlBuilderPostgresSql.CreateInsert")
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
		colSql = CreateColumnNamesSql(cols, False)


		' Obtain valid sql for the parameters for each column

		Dim colInsertSql As String
		colInsertSql = CreateColumnInsertParameters(cols, value)

		' Create an empty string builder
		Dim result As New StringBuilder
		result.Append(" Insert into " & tableName & " " & colSql & " values " & colInsertSql)

		Dim identityColumn As DatabaseColumn
		identityColumn = m.ObtainIdentityColumn(cols)

		If identityColumn IsNot Nothing Then
			AppendIdentityColumnSelectPostgreSql(result, identityColumn)
		End If
		Return result.ToString
	End Function

	''' <param name="value"></param>
	''' <remarks></remarks>
	Public Overrides Function CreateSqlParameterName(ByVal value As DatabaseColumn) As String
		If value Is Nothing Then
			Throw New ArgumentNullException("value")
		End If
		' For property Id the placeholder is ":Id".
		Return ":" & value.MappedPropertyName
	End Function


End Class
