''' <summary>
''' Wraps a change tracked object; the mapper answers for the wrapped Value.
''' </summary>
Public Interface IChangeTrackingAdapter
    ReadOnly Property Value As Object
    Function ObtainColumns() As IList(Of DatabaseColumn)
End Interface
