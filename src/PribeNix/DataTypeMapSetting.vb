''' <summary>
''' Holds one type-mapping row: a database-type key, fixed at construction, and the .NET type name
''' it maps to, which stays editable; DatabaseDefinition matches keys such as "int32_cs"
''' case-insensitively.
''' </summary>
Public Class DataTypeMapSetting

    Public Sub New(databaseType As String, dotNetType As String)
        m_DatabaseType = databaseType
        m_DotNetType = dotNetType
    End Sub

    Private m_DatabaseType As String
    Private m_DotNetType As String

    Public ReadOnly Property DatabaseType As String
        Get
            Return m_DatabaseType
        End Get
    End Property

    Public Property DotNetType As String
        Get
            Return m_DotNetType
        End Get
        Set(ByVal value As String)
            m_DotNetType = value
        End Set
    End Property

End Class
