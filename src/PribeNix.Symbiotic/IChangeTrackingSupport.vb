''' <summary>
''' Marks an object that can be wrapped in a ChangeTrackingAdapter.
''' </summary>
Public Interface IChangeTrackingSupport
End Interface
