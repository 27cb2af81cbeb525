' Binding list that lets a bound grid sort it by any property. ApplySortCore sorts the inner list
' in place with PropertyComparer and records the property and direction, which the sort properties
' report back. Removing the sort only clears the flag and keeps the current order.
Imports System.ComponentModel

<CLSCompliant(True)> _
Public Class SortedBindingList(Of T)
    Inherits BindingList(Of T)

    Private m_bIsSorted As Boolean = False
    Private m_SortDirection As ListSortDirection
    Private m_SortProperty As PropertyDescriptor

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get
            Return Me.m_bIsSorted
        End Get
    End Property

    Protected Overrides Sub RemoveSortCore()
        Me.m_bIsSorted = False
    End Sub

    Public Sub AddRange(items As IList)
        ' Each item is cast to T, so an item of another type throws InvalidCastException partway
        ' and leaves the earlier items added. Each Add raises its own change event.
        For i As Integer = 0 To items.Count - 1
            MyBase.Add(DirectCast(items(i), T))
        Next i
    End Sub

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)

        ' Sorting needs the inner list to be a List(Of T), as it is when this list was built
        ' empty. A list wrapping some other IList is reported unsorted and keeps its order.
        Dim sortItems As List(Of T) = TryCast(Me.Items, List(Of T))

        If sortItems IsNot Nothing Then
            Me.m_SortDirection = direction
            Me.m_SortProperty = prop
            Dim comparer As PropertyComparer(Of T) = New PropertyComparer(Of T)(prop, direction)
            sortItems.Sort(comparer)
            m_bIsSorted = True
        Else
            m_bIsSorted = False
        End If

        ' This is raised in both branches. A reset tells bound views to read the whole list again.
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get
            Return m_SortProperty
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get
            Return m_SortDirection
        End Get
    End Property

End Class
