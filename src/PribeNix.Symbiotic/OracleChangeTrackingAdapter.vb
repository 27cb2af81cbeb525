''' <remarks>
''' This class overrides the column detection within the ChangeTrackingAdapter class.
''' </remarks>
''' <seealso cref="ChangeTrackingAdapter"/>
<System.Diagnostics.DebuggerDisplay("ChangeTracking: {m_Value}")>
Public Class OracleChangeTrackingAdapter
    Inherits ChangeTrackingAdapter

    Private m_factory As IDatabaseTypesFactory

    Public Sub New(factory As IDatabaseTypesFactory, value As IChangeTrackingSupport)
        MyBase.New(factory, value)
        m_factory = factory
    End Sub

    ''' <summary>
    ''' Columns come from the factory's object database mapper for the tracked Value, not from the
    ''' detection in ChangeTrackingAdapter.
    ''' </summary>
    Public Overrides Function ObtainColumns() As System.Collections.Generic.IList(Of DatabaseColumn)
        Return m_factory.CreateObjectDatabaseMapper().ObtainColumns(Value)
    End Function


End Class
