' Orders items by the value of one property, in ascending or descending order, for
' SortedBindingList's sort. The value is read by reflection from each item's runtime type.
' Descending reuses the ascending comparison and negates it; Nothing values and values without
' IComparable follow their own rules.
Imports System.ComponentModel

Public Class PropertyComparer(Of T)
    Inherits Comparer(Of T)

    Private _property As PropertyDescriptor
    Private _direction As ListSortDirection

    Public Sub New([property] As PropertyDescriptor, direction As ListSortDirection)
        _property = [property]
        _direction = direction
    End Sub

    Public Overrides Function Compare(x As T, y As T) As Integer
        Dim xValue As Object = GetPropertyValue(x, _property.Name)
        Dim yValue As Object = GetPropertyValue(y, _property.Name)

        If _direction = ListSortDirection.Ascending Then
            Return CompareAscending(xValue, yValue)
        Else
            Return CompareDescending(xValue, yValue)
        End If
    End Function

    Public Overloads Function Equals(x As T, y As T) As Boolean
        Return x.Equals(y)
    End Function

    Public Overloads Function GetHashCode(obj As T) As Integer
        Return obj.GetHashCode()
    End Function

    Private Function CompareAscending(xValue As Object, yValue As Object) As Integer
        ' Nothing sorts before any value and equals only Nothing, so Nothing values gather at the
        ' start.
        If xValue Is Nothing Then
            Return If(yValue Is Nothing, 0, -1)
        ElseIf yValue Is Nothing Then
            Return 1
        End If

        Dim result As Integer

        ' A value that is not IComparable compares as 0 when Equals says so, and otherwise by its
        ' ToString text. So two distinct objects of one class sort by their text.
        If TypeOf xValue Is IComparable Then
            result = DirectCast(xValue, IComparable).CompareTo(yValue)
        ElseIf xValue.Equals(yValue) Then
            result = 0
        Else
            result = xValue.ToString().CompareTo(yValue.ToString())
        End If

        Return result
    End Function

    Private Function CompareDescending(xValue As Object, yValue As Object) As Integer
        ' Negating also moves Nothing values to the end. A value against Nothing gives 1 ascending
        ' and -1 here.
        Return CompareAscending(xValue, yValue) * -1
    End Function

    Private Function GetPropertyValue(value As T, [property] As String) As Object
        ' Looks the property up by name on the item's own type, not through the descriptor. So
        ' items of different classes that share a property name can be compared.
        Return value.GetType().GetProperty([property]).GetValue(value, Nothing)
    End Function
End Class
