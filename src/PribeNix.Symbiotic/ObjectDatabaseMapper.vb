''' <summary>
''' The instance face of ObjectReflector for one factory. For an IChangeTrackingAdapter it answers
''' for the adapter's Value, and takes the columns from the adapter.
''' </summary>
Public Class ObjectDatabaseMapper
    Implements IObjectDatabaseMapper

    ''' <summary>
    ''' Passed to the reflector's column and table name lookups; key, identity and relation lookups
    ''' do not use it.
    ''' </summary>
    Private m_Factory As IDatabaseTypesFactory

    Public Sub New(factory As IDatabaseTypesFactory)
        m_Factory = factory
    End Sub

    ''' <summary>
    ''' For an IChangeTrackingAdapter returns its Value, otherwise the value as given, so table
    ''' names and relations come from the tracked object.
    ''' </summary>
    Private Shared Function Unwrap(value As Object) As Object
        Dim adapter As IChangeTrackingAdapter = TryCast(value, IChangeTrackingAdapter)
        If adapter IsNot Nothing Then
            Return adapter.Value
        End If
        Return value
    End Function

    Public Function ObtainColumns(value As Object) As IList(Of DatabaseColumn) Implements IObjectDatabaseMapper.ObtainColumns
        ' Checks for an adapter instead of unwrapping: an adapter answers with its own columns
        ' rather than those reflected from its Value.
        Dim adapter As IChangeTrackingAdapter = TryCast(value, IChangeTrackingAdapter)
        If adapter IsNot Nothing Then
            Return adapter.ObtainColumns()
        End If
        Return ObjectReflector.ObtainColumns(m_Factory, value)
    End Function

    Public Function ObtainReadTableName(value As Object) As String Implements IObjectDatabaseMapper.ObtainReadTableName
        Return ObjectReflector.ObtainReadTableName(m_Factory, Unwrap(value))
    End Function

    Public Function ObtainWriteTableName(value As Object) As String Implements IObjectDatabaseMapper.ObtainWriteTableName
        Return ObjectReflector.ObtainWriteTableName(m_Factory, Unwrap(value))
    End Function

    Public Function ObtainPrimaryKeyColumns(value As Object) As IList(Of DatabaseColumn) Implements IObjectDatabaseMapper.ObtainPrimaryKeyColumns
        ' Goes through ObtainColumns, so for an adapter the keys are picked from the adapter's
        ' columns.
        Return ObjectReflector.ObtainPrimaryKeyColumns(ObtainColumns(value))
    End Function

    Public Function ObtainPrimaryKeyColumns(cols As IList(Of DatabaseColumn)) As IList(Of DatabaseColumn) Implements IObjectDatabaseMapper.ObtainPrimaryKeyColumns
        Return ObjectReflector.ObtainPrimaryKeyColumns(cols)
    End Function

    Public Function ObtainIdentityColumn(cols As IList(Of DatabaseColumn)) As DatabaseColumn Implements IObjectDatabaseMapper.ObtainIdentityColumn
        ' Delegates straight to ObjectReflector with the columns as given.
        Return ObjectReflector.ObtainIdentityColumn(cols)
    End Function

    Public Function ObtainRelations(value As Object) As IList(Of DatabaseRelation) Implements IObjectDatabaseMapper.ObtainRelations
        ' Only the unwrapped object is passed, without the factory, so relations do not vary by
        ' database.
        Return ObjectReflector.ObtainRelations(Unwrap(value))
    End Function

End Class
