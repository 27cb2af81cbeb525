''' <summary>
''' Abstract base for the exceptions shown here, so one Catch of SymbioticException covers every
''' subclass; constructors forward to Exception.
''' </summary>
Public MustInherit Class SymbioticException
    Inherits Exception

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
