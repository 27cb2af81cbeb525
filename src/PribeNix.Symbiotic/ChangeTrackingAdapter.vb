''' <summary>
''' Wraps a change tracked object for the SQL builders; its columns are those of Value.
''' </summary>
<DebuggerDisplay("ChangeTracking: {m_Value}")>
Public Class ChangeTrackingAdapter
    Implements IChangeTrackingAdapter

    Private m_Factory As IDatabaseTypesFactory
    Private m_Value As IChangeTrackingSupport

    Public Sub New(factory As IDatabaseTypesFactory, value As IChangeTrackingSupport)
        m_Factory = factory
        m_Value = value
    End Sub

    Public ReadOnly Property Value As Object Implements IChangeTrackingAdapter.Value
        Get
            Return m_Value
        End Get
    End Property

    Public Overridable Function ObtainColumns() As IList(Of DatabaseColumn) Implements IChangeTrackingAdapter.ObtainColumns
        Return ObjectReflector.ObtainColumns(m_Factory, m_Value)
    End Function

End Class
