''' <summary>
''' The DbType a factory uses for DateTime values.
''' </summary>
Public Enum DateTimeType
    Unset
    DateTime
    DateTime2
End Enum
