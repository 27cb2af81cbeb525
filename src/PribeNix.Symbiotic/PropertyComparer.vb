' Compares two objects of the same runtime type property by property and returns a
' PropertyDifference for each mismatch. Compare walks the public properties that pass
' FilterProperty. Values whose runtime type is in m_SimpleTypes, or is an enum, are compared with
' Equals. Properties whose declared type name looks like a list go to CompareLists for an
' index-by-index compare, and other objects are recursed into only when compareFullTree is True.
' The Protected Overridable helpers decide what counts as simple, a collection or equal, so a
' subclass can change those rules.
Imports System.Reflection

''' <summary>
'''  Compares all the properties of an object to the properties of another.
''' </summary>
Public Class PropertyComparer

    ''' <summary>
    ''' Types are matched by their short Name only, so any type with one of these names counts as
    ''' simple whatever its namespace.
    ''' </summary>
    Private Shared m_SimpleTypes As String() = {"ArrayList", _
                                    "Rectangle", _
                                    "Point", _
                                    "Size", _
                                    "Int16", "Int32", "Int64", "Long", _
                                    "SByte", "UInt16", "UInt32", "UInt64", "Guid", _
                                    "Single", "Short", _
                                     "Byte", _
                                    "Decimal", _
                                    "Double", _
                                    "IntPtr", _
                                    "Cursor", _
                                    "Boolean", _
                                    "Color", _
                                    "String", _
                                    "Char", _
                                    "Bitmap", _
                                    "DateTime", _
                                    "DateTimeOffset", _
                                    "Font", _
                                    "ControlBindingsCollection", _
                                    "ControlCollection"}


    ''' <summary>
    ''' Compares object1 with object2. 
    ''' Object1 and object2 must be of the same type.
    ''' Only the first level of properties of object1 will be compared with the same property of object 2.
    ''' </summary>
    Public Overridable Function Compare(object1 As [Object], object2 As [Object]) As IList(Of PropertyDifference)
        If object1 Is Nothing Then
            Throw New ArgumentNullException("object1")
        End If
        If object2 Is Nothing Then
            Throw New ArgumentNullException("object2")
        End If
        ' With compareFullTree False, nested objects are not compared; only simple and list
        ' properties produce differences.
        Return Compare(object1, object2, False, "Root")
    End Function

    ''' <summary>
    ''' When this is Nothing every property is compared; otherwise only properties for which the
    ''' predicate returns True are compared.
    ''' </summary>
    Public Property FilterProperty As Predicate(Of PropertyInfo)

    Public Overridable Function Compare(object1 As [Object], object2 As [Object], compareFullTree As Boolean, parentName As String) As IList(Of PropertyDifference)
        If object1 Is Nothing Then
            Throw New ArgumentNullException("object1")
        End If
        If object2 Is Nothing Then
            Throw New ArgumentNullException("object2")
        End If
        ' The types must match exactly, so a derived instance compared with its base type throws.
        If Not (object1.[GetType]().Equals(object2.[GetType]())) Then
            Throw New ArgumentException("Objects must be of the same type. object1= " & object1.[GetType]().Name & ", object2= " & object2.[GetType]().Name)
        End If

        Dim propList As IList(Of PropertyDifference) = New List(Of PropertyDifference)
        Dim propertyInfoArray As PropertyInfo() = ObtainProperties(object1)

        For Each pInfo As PropertyInfo In propertyInfoArray

            If FilterProperty Is Nothing OrElse FilterProperty.Invoke(pInfo) Then

                Dim val1 As Object = pInfo.GetValue(object1)
                Dim val2 As Object = pInfo.GetValue(object2)

                ' Properties that are Nothing on both sides count as equal and are skipped.
                If Not (val1 Is Nothing) OrElse Not (val2 Is Nothing) Then

                    Dim o As Object
                    If val1 Is Nothing Then
                        o = val2
                    Else
                        o = val1
                    End If

                    ' The runtime type of whichever value is not Nothing decides, so an
                    ' Object-typed property holding an Int32 counts as simple. In a full-tree
                    ' compare, an object on one side only is reported below like a simple value.
                    Dim oneSidedObject As Boolean = compareFullTree AndAlso ((val1 Is Nothing) Or (val2 Is Nothing)) AndAlso Not IsCollectionProperty(pInfo.PropertyType())
                    ' In a one-level compare, a value that is neither simple nor a list and is
                    ' present on one side only is passed over and produces no difference.
                    If Not (CheckIsSimpleObject(o)) AndAlso Not oneSidedObject Then


                        If IsCollectionProperty(pInfo.PropertyType()) Then
                            ' Child entries are named after the parent type and property; for
                            ' example, property Lines on type Order gives "Order.Lines".
                            Dim subProps As IList(Of PropertyDifference) = CompareLists(val1, val2, object1.GetType().Name + "." + pInfo.Name)
                            CType(propList, List(Of PropertyDifference)).AddRange(subProps)
                        Else
                            If compareFullTree Then
                                ' A fresh PropertyComparer is used for each nested level, so
                                ' FilterProperty and any subclass overrides do not apply below the
                                ' top.
                                Dim pc As New PropertyComparer()
                                Dim subProps As IList(Of PropertyDifference) = pc.Compare(val1, val2, compareFullTree, object1.GetType().Name + "." + pInfo.Name)
                                CType(propList, List(Of PropertyDifference)).AddRange(subProps)
                            End If
                        End If

                    Else

                        ' One side is Nothing here, either for a simple value or, in a full-tree
                        ' compare, for any non-list object, and that always counts as a
                        ' difference.
                        If (val1 Is Nothing) Or (val2 Is Nothing) Then
                            Dim diff As New PropertyDifference
                            diff.ParentName = parentName
                            diff.TypeName = object1.GetType().Name
                            diff.PropertyName = pInfo.Name
                            diff.Value1 = val1
                            diff.Value2 = val2
                            propList.Add(diff)
                        ElseIf Not (CompareValues(val1, val2)) Then
                            Dim diff As New PropertyDifference()
                            diff.ParentName = parentName
                            diff.TypeName = object1.GetType().Name
                            diff.PropertyName = pInfo.Name
                            diff.Value1 = val1
                            diff.Value2 = val2
                            propList.Add(diff)
                        End If


                    End If

                End If

            End If

        Next

        Return propList
    End Function

    ''' <summary>
    ''' Lists are compared position by position. A Nothing list counts as empty, and a value that is
    ''' not an IList makes CType throw InvalidCastException.
    ''' </summary>
    Public Overridable Function CompareLists(list1 As [Object], list2 As [Object], ParentName As String) As IList(Of PropertyDifference)
        Dim propList As IList(Of PropertyDifference) = New List(Of PropertyDifference)

        Dim lst1 As IList = Nothing
        If list1 IsNot Nothing Then
            lst1 = CType(list1, IList)
        Else
            lst1 = New List(Of Object)()
        End If

        Dim lst2 As IList = Nothing
        If list2 IsNot Nothing Then
            lst2 = CType(list2, IList)
        Else
            lst2 = New List(Of Object)()

        End If

        ' FindMaxLines returns the highest index, not a count. Lists of 3 and 5 items give 4, so
        ' indices 0 to 4 are compared, and items 3 and 4 of the longer list show up with Nothing
        ' on the other side. Two empty lists give -1, and the loop never runs.
        Dim maxLines As Integer = FindMaxLines(lst1, lst2)

        Dim line As Integer = -1

        While line < maxLines
            line += 1
            Dim ln1 As [Object] = ObtainLine(line, lst1)
            Dim ln2 As [Object] = ObtainLine(line, lst2)
            If Not (CompareValues(ln1, ln2)) Then

                Dim diff As New PropertyDifference()
                diff.ParentName = ParentName
                If ln1 IsNot Nothing Then
                    diff.TypeName = ln1.[GetType]().Name
                ElseIf ln2 IsNot Nothing Then
                    diff.TypeName = ln2.[GetType]().Name
                End If
                ' PropertyName repeats the list path; the index of the differing item is not
                ' recorded.
                diff.PropertyName = ParentName
                diff.Value1 = ln1
                diff.Value2 = ln2
                propList.Add(diff)
            End If
        End While

        Return propList

    End Function

    Protected Overridable Function ObtainProperties(value As Object) As PropertyInfo()
        Return value.[GetType]().GetProperties()
    End Function

    Protected Overridable Function CheckIsSimpleObject(value As [Object]) As Boolean
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If

        If (Array.IndexOf(m_SimpleTypes, value.[GetType]().Name) >= 0) Then
            Return True
        ElseIf value.[GetType]().BaseType.Name = "Enum" Then
            Return True

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Uses Equals, so values of a reference type without an Equals override match only when they
    ''' are the same instance.
    ''' </summary>
    Protected Overridable Function CompareValues(value1 As [Object], value2 As [Object]) As Boolean
        If value1 Is Nothing Then
            Return value2 Is Nothing
        End If
        Return value1.Equals(value2)

    End Function


    Protected Overridable Function IsCollectionProperty(value As Type) As Boolean

        ' Decided by the declared type's name prefix, ignoring case: List`1 and IList`1 match, as
        ' does any other type whose name starts with List.
        If value.Name.StartsWith("IList", StringComparison.OrdinalIgnoreCase) Then
            Return True
        ElseIf value.Name.StartsWith("List", StringComparison.OrdinalIgnoreCase) Then
            Return True
        ElseIf value.Name.StartsWith("SymbioticList", StringComparison.OrdinalIgnoreCase) Then
            Return True
        Else
            Return False

        End If

    End Function


    ''' <summary>
    ''' A Nothing list leaves its value at 0, as if it held one item; CompareLists never passes
    ''' Nothing.
    ''' </summary>
    Protected Overridable Function FindMaxLines(lines1 As IList, lines2 As IList) As Integer
        Dim maxLines1 As Integer
        If lines1 IsNot Nothing Then
            maxLines1 = lines1.Count() - 1
        End If
        Dim maxLines2 As Integer
        If lines2 IsNot Nothing Then
            maxLines2 = lines2.Count() - 1
        End If
        Return Math.Max(maxLines1, maxLines2)
    End Function

    Protected Overridable Function ObtainLine(lineNumber As Integer, lines As IList) As [Object]
        If lines Is Nothing Then
            Return Nothing
        End If

        Dim ln As [Object] = Nothing
        ' An index past the end yields Nothing, which CompareValues treats as equal only to
        ' another Nothing.
        If lineNumber <= (lines.Count() - 1) Then
            ln = lines(lineNumber)
        Else
            Return ln
        End If

        Return ln

    End Function


End Class
