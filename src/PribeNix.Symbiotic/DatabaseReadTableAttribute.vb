''' <summary>
''' Names the table or view a class is read from, before its DatabaseTableAttribute.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class DatabaseReadTableAttribute
    Inherits Attribute

    Public Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Public Property TableName As String

End Class
