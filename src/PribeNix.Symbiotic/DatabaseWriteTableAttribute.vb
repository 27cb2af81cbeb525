''' <summary>
''' Names the table a class is written to, before its DatabaseTableAttribute.
''' </summary>
<AttributeUsage(AttributeTargets.Class)>
Public Class DatabaseWriteTableAttribute
    Inherits Attribute

    Public Sub New(tableName As String)
        Me.TableName = tableName
    End Sub

    Public Property TableName As String

End Class
