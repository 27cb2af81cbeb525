Imports System.Text

''' <summary>
''' SQLite variant; only identity retrieval and reserved-name handling differ from the SQL Server
''' builder.
''' </summary>
<CLSCompliant(True)> Public Class SqlBuilderSqlite
    Inherits SqlBuilderSqlServer

    ''' <param name="factory">The database type factory</param>
	Public Sub New(ByVal factory As IDatabaseTypesFactory)
		MyBase.New(factory)

	End Sub

    ''' <param name="builder">The string builder to append to</param>
    ''' <remarks></remarks>
	Protected Overrides Sub AppendIdentityColumnSelect(ByVal builder As StringBuilder)
		If builder Is Nothing Then
			Throw New ArgumentNullException("builder")
		End If
        ' This runs as a second statement after the insert. last_insert_rowid() reports the last
        ' row inserted on the same connection, so both must run on one connection.
        builder.Append(";Select last_insert_rowid() As id")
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
		' Always False, so no column name is ever quoted.
        Return False
    End Function
End Class
