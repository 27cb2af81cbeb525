''' <summary>
''' The kind of command handed to CommandExecuteHelper.
''' </summary>
Public Enum CommandExecutionType
    CommandRead
End Enum
