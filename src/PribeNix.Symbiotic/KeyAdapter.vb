''' <summary>
''' A dictionary key over a key value: equal when the values are, with numbers compared by value so
''' that an Integer parent key meets a Long child value.
''' </summary>
<DebuggerDisplay("KeyAdapter: {m_Value}")>
Public Class KeyAdapter

    Private m_Value As Object

    Public Sub New(value As Object)
        m_Value = value
        If value IsNot Nothing Then
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal
                    m_Value = Convert.ToDecimal(value)
            End Select
        End If
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As KeyAdapter = TryCast(obj, KeyAdapter)
        Return other IsNot Nothing AndAlso Object.Equals(m_Value, other.m_Value)
    End Function

    Public Overrides Function GetHashCode() As Integer
        If m_Value Is Nothing Then
            Return 0
        End If
        Return m_Value.GetHashCode()
    End Function

End Class
