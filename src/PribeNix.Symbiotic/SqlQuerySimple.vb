Imports System.Data.Common

''' <summary>
''' A SQL statement with its parameters. With ShouldPerformValidation on, the loader refuses SQL
''' that holds a quote.
''' </summary>
<DebuggerDisplay("SqlQuerySimple: {m_Label} {m_Sql}")>
Public Class SqlQuerySimple
    Implements ISqlQuery

    Private m_Sql As String
    Private m_Label As String
    Private m_Parameters As IList(Of DbParameter) = New List(Of DbParameter)

    Public Sub New(sql As String, label As String)
        m_Sql = sql
        m_Label = label
        ShouldPerformValidation = True
    End Sub

    Public ReadOnly Property Sql As String Implements ISqlQuery.Sql
        Get
            Return m_Sql
        End Get
    End Property

    Public ReadOnly Property Label As String Implements ISqlQuery.Label
        Get
            Return m_Label
        End Get
    End Property

    Public ReadOnly Property Parameters As IList(Of DbParameter) Implements ISqlQuery.Parameters
        Get
            Return m_Parameters
        End Get
    End Property

    Public Property ShouldPerformValidation As Boolean Implements ISqlQuery.ShouldPerformValidation

    Public Property ReturnType As Type Implements ISqlQuery.ReturnType

    Public Sub AddParameter(parameter As DbParameter) Implements ISqlQuery.AddParameter
        m_Parameters.Add(parameter)
    End Sub

    ''' <summary>
    ''' The parameter is made on a connection of the factory's own driver, closed again at once.
    ''' </summary>
    Public Sub CreateAndAddParameter(factory As IDatabaseTypesFactory, dbType As DbType, name As String, value As Object) Implements ISqlQuery.CreateAndAddParameter
        Using connection As DbConnection = factory.CreateConnection()
            Dim parameter As DbParameter = factory.CreateParameter(connection, name, dbType)
            parameter.Value = If(value, DBNull.Value)
            AddParameter(parameter)
        End Using
    End Sub

End Class
