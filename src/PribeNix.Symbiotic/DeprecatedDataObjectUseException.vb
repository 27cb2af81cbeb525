''' <summary>
''' Thrown by DeprecationManager when a table or column matches a Deprecated row whose
''' ThrowException is True.
''' </summary>
Public Class DeprecatedDataObjectUseException
    Inherits SymbioticException

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub

End Class
