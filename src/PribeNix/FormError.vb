''' <summary>
''' Shows the full text of an exception; the caller fills txtError before ShowDialog.
''' </summary>
Public Class FormError

End Class
