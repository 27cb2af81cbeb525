Imports System.Reflection

''' <summary>
''' A mapped property and the column it is stored in, read from its DatabaseColumnAttribute.
''' </summary>
<DebuggerDisplay("DatabaseColumn: {DatabaseColumnName} {MappedPropertyName}")>
Public Class DatabaseColumn

    ''' <summary>
    ''' Each attribute setting is copied once here. DatabaseColumnName, MappedPropertyName and the
    ''' four flags are read-only afterwards.
    ''' </summary>
    Public Sub New(attribute As DatabaseColumnAttribute, propertyInfo As PropertyInfo)
        DatabaseColumnName = attribute.ColumnName
        IsPrimaryKey = attribute.IsPrimaryKey
        IsIdentityColumn = attribute.IsIdentityColumn
        IsReadOnlyColumn = attribute.IsReadOnlyColumn
        IsRowVersion = attribute.IsRowVersion
        SequenceName = attribute.SequenceName
        MappedPropertyName = propertyInfo.Name
        ' Me is needed because the parameter shadows the property of the same name.
        Me.PropertyInfo = propertyInfo
    End Sub

    Public ReadOnly Property DatabaseColumnName As String
    Public ReadOnly Property MappedPropertyName As String
    Public ReadOnly Property IsPrimaryKey As Boolean
    Public ReadOnly Property IsIdentityColumn As Boolean
    Public ReadOnly Property IsReadOnlyColumn As Boolean
    Public ReadOnly Property IsRowVersion As Boolean
    ''' <summary>
    ''' SequenceName and PropertyInfo keep public setters, so unlike the other values they can be
    ''' replaced after construction.
    ''' </summary>
    Public Property SequenceName As String
    Public Property PropertyInfo As PropertyInfo

End Class
