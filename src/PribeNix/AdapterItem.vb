''' <summary>
''' Holds where a found provider lives: the path of its assembly file and the full name of a class
''' in it. SchemaAdapterServices fills both and CreateInstance reads them back.
''' </summary>
Public Class AdapterItem
    Implements IAdapterItem

    Private m_AssemblyPath As String
    Private m_ClassName As String

    Public Property AssemblyPath As String Implements IAdapterItem.AssemblyPath
        Get
            Return m_AssemblyPath
        End Get
        Set(value As String)
            m_AssemblyPath = value
        End Set
    End Property

    Public Property ClassName As String Implements IAdapterItem.ClassName
        Get
            Return m_ClassName
        End Get
        Set(value As String)
            m_ClassName = value
        End Set
    End Property
End Class
