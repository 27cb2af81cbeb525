''' <summary>
''' The languages the code generator writes.
''' </summary>
Public Enum Language
    CSharp
    VisualBasic
End Enum
