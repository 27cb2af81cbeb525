''' <summary>
''' Maps a property to a database column.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class DatabaseColumnAttribute
    Inherits Attribute

    ''' <summary>
    ''' IsReadOnlyColumn and IsRowVersion have no constructor parameters, so they stay False unless
    ''' set by name in the attribute usage, e.g. &lt;DatabaseColumn("Ver", IsRowVersion:=True)&gt;;
    ''' SequenceName stays Nothing when omitted.
    ''' </summary>
    Public Sub New(columnName As String, Optional isPrimaryKey As Boolean = False, Optional isIdentityColumn As Boolean = False, Optional sequenceName As String = Nothing)
        Me.ColumnName = columnName
        Me.IsPrimaryKey = isPrimaryKey
        Me.IsIdentityColumn = isIdentityColumn
        Me.SequenceName = sequenceName
    End Sub

    Public Property ColumnName As String
    Public Property IsPrimaryKey As Boolean
    Public Property IsIdentityColumn As Boolean
    Public Property SequenceName As String
    Public Property IsReadOnlyColumn As Boolean
    Public Property IsRowVersion As Boolean

End Class
