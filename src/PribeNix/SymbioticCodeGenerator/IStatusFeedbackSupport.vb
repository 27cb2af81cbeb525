Namespace SymbioticCodeGenerator
''' <summary>
''' Describes the interface for forms wanting to display status changes
''' </summary>
Public Interface IStatusFeedbackSupport

    ''' <summary>
    ''' Receives a progress message to show while work runs.
    ''' </summary>
    Sub UpdateStatus(ByVal value As String)

End Interface

End Namespace
