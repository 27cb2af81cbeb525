''' <summary>
''' Names the table a class is read from and written to.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class DatabaseTableAttribute
    Inherits Attribute

    Public Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Public Property TableName As String

End Class
