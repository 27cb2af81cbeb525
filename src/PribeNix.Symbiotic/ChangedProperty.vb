''' <summary>
''' Holds one property's name together with the values it had before and after an edit, as plain
''' settable fields with no checks. Either value may be Nothing, and nothing keeps OldValue and
''' NewValue consistent with each other.
''' </summary>
<System.Diagnostics.DebuggerDisplay("ChangedProperty: {m_PropertyName} old= {m_OldValue} new= {m_NewValue}")> _
Public Class ChangedProperty

#Region " properties "

    Private m_OldValue As Object
    Private m_NewValue As Object
    Private m_PropertyName As String

    Public Property PropertyName() As String
        Get
            Return m_PropertyName
        End Get
        Set(ByVal value As String)
            m_PropertyName = value
        End Set
    End Property

    Public Property OldValue() As Object
        Get
            Return m_OldValue
        End Get
        Set(ByVal value As Object)
            m_OldValue = value
        End Set
    End Property

    Public Property NewValue() As Object
        Get
            Return m_NewValue
        End Get
        Set(ByVal value As Object)
            m_NewValue = value
        End Set
    End Property

#End Region

End Class
