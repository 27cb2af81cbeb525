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

    ''' <summary>
    ''' The default property template combo shows this.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
