''' <summary>
''' A code template read from a template file header.
''' </summary>
<DebuggerDisplay("TemplateInfo: {Name} {TemplateType}")>
Public Class TemplateInfo

    Public Property Name As String
    Public Property NameCode As String
    Public Property Description As String
    Public Property FileName As String
    Public Property TemplateType As TemplateType

End Class
