''' <summary>
''' Holds one mismatch found by PropertyComparer: the path it was found under, the type and property
''' names, and the two compared values. Either value may be Nothing when only one side had one. For
''' list items, TypeName is the item's type and PropertyName repeats the path.
''' </summary>
<System.Diagnostics.DebuggerDisplay("PropertyDifference: Parent= {ParentName} {TypeName}.{PropertyName} v1= {Value1} , v2= {Value2}")> _
Public Class PropertyDifference

    Private _ParentName As String


    Public Property ParentName As String
        Get
            Return _ParentName
        End Get
        Set(ByVal value As String)
            _ParentName = value
        End Set
    End Property

    Private _TypeName As String


    Public Property TypeName As String
        Get
            Return _TypeName
        End Get
        Set(ByVal value As String)
            _TypeName = value
        End Set
    End Property

    Private _PropertyName As String

    Public Property PropertyName As String
        Get
            Return _PropertyName
        End Get
        Set(ByVal value As String)
            _PropertyName = value
        End Set
    End Property

    ''' <summary>
    ''' Value1 comes from the first object or list, and Value2 from the second.
    ''' </summary>
    Private _Value1 As Object

    Public Property Value1 As Object
        Get
            Return _Value1
        End Get
        Set(ByVal value As Object)
            _Value1 = value
        End Set
    End Property

    Private _Value2 As Object

    Public Property Value2 As Object
        Get
            Return _Value2
        End Get
        Set(ByVal value As Object)
            _Value2 = value
        End Set
    End Property

End Class
