Namespace SymbioticCodeGenerator.Adapters
''' <summary>
''' Describes the interface for Adapters
''' </summary>
<CLSCompliant(True)>
Public Interface IAdapterItem

    Property AssemblyPath() As String
    ''' <summary>
    ''' Class to load by name from the assembly at AssemblyPath.
    ''' </summary>
    Property ClassName() As String

End Interface

End Namespace
