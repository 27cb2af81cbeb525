Imports System.Text

''' <summary>
''' Writes a value into SQL text as a literal of the factory's database.
''' </summary>
Public Interface ISqlValueAppender
    Sub AppendValue(value As Object, builder As StringBuilder)
End Interface
