''' <summary>
''' SymbioticException subclass for database write failures; its constructors pass message and inner
''' exception straight to the base.
''' </summary>
Public Class DatabaseWriteException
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
