Imports System.Data.Common

''' <summary>
''' Runs commands; a database error becomes a DatabaseReadException.
''' </summary>
Public NotInheritable Class CommandExecuteHelper

    Private Sub New()
    End Sub

    Public Shared Function CommandExecuteReader(factory As IDatabaseTypesFactory, executionType As CommandExecutionType, command As DbCommand, label As String) As DbDataReader
        Try
            Return command.ExecuteReader()
        Catch ex As DbException
            ' Only a DbException is wrapped here, and other exceptions pass through unchanged. The
            ' label goes before the provider's message so the failing call can be found, and the
            ' original stays as the inner exception.
            Throw New DatabaseReadException("Error reading from the database. Label: " & label & " " & ex.Message, ex)
        End Try
    End Function

End Class
