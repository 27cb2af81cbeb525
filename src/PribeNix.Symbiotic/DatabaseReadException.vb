''' <summary>
''' SymbioticException subclass for read failures; DeprecationManager catches this type and stores
''' it instead of letting it propagate.
''' </summary>
Public Class DatabaseReadException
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
