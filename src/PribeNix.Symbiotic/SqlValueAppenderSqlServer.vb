Imports System.Globalization
Imports System.Text

''' <summary>
''' Writes values as SQL Server literals: strings and Guids quoted with quotes doubled, dates in
''' ISO form, Booleans as 1 or 0, numbers in the invariant culture.
''' </summary>
Public Class SqlValueAppenderSqlServer
    Implements ISqlValueAppender

    ''' <summary>
    ''' Nothing and DBNull both write an unquoted NULL. Types not matched by the earlier branches
    ''' are written unquoted through Convert.ToString with the invariant culture, so 1.5 is written
    ''' as 1.5 whatever the current culture.
    ''' </summary>
    Public Sub AppendValue(value As Object, builder As StringBuilder) Implements ISqlValueAppender.AppendValue
        If value Is Nothing OrElse TypeOf value Is DBNull Then
            builder.Append("NULL")
        ElseIf TypeOf value Is Boolean Then
            AppendBoolean(CBool(value), builder)
        ElseIf TypeOf value Is DateTime Then
            ' The date string comes from the overridable format, so subclasses change only the
            ' precision and layout. The quoting stays the same.
            AppendText(CDate(value).ToString(ObtainDateFormat(), CultureInfo.InvariantCulture), builder)
        ElseIf TypeOf value Is String OrElse TypeOf value Is Guid OrElse TypeOf value Is Char Then
            AppendText(value.ToString(), builder)
        Else
            builder.Append(Convert.ToString(value, CultureInfo.InvariantCulture))
        End If
    End Sub

    Protected Overridable Sub AppendBoolean(value As Boolean, builder As StringBuilder)
        builder.Append(If(value, "1", "0"))
    End Sub

    Protected Overridable Function ObtainDateFormat() As String
        Return "yyyy-MM-ddTHH:mm:ss.fff"
    End Function

    ''' <summary>
    ''' This doubles each quote before wrapping the value, so it's becomes 'it''s'. It is not
    ''' overridable, so every subclass quotes the same way.
    ''' </summary>
    Protected Sub AppendText(value As String, builder As StringBuilder)
        builder.Append("'")
        builder.Append(value.Replace("'", "''"))
        builder.Append("'")
    End Sub

End Class
