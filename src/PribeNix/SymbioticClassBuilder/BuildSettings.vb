Imports PribeNix.Symbiotic

Namespace SymbioticClassBuilder
''' <summary>
''' The choices of the settings tab that ClassBuilder applies to every generated class.
''' </summary>
Public Class BuildSettings

    ''' <summary>
    ''' Every setting is a plain auto-property with no validation, so an empty OutputFolder or
    ''' NamespaceName is kept exactly as assigned, and a Boolean left unset reads False.
    ''' </summary>
    Public Property Language As Language
    Public Property OutputFolder As String
    Public Property IncludeNamespace As Boolean
    Public Property NamespaceName As String
    Public Property InheritsClass As Boolean
    Public Property InheritedClassName As String
    Public Property AddDebuggerDisplayAttributes As Boolean
    Public Property AddDatabaseTypesFactory As Boolean
    Public Property LibraryImports As String
    Public Property MakeClassesPartial As Boolean
    Public Property MakeClassesSerializable As Boolean
    Public Property MakeNullableColumnsNullableTypes As Boolean
    Public Property DontAddORMAttributes As Boolean

End Class
End Namespace
