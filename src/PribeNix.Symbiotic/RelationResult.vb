''' <summary>Represents return data for loading a relationship.</summary>
<CLSCompliant(True)>
Public Class RelationResult

#Region "Member Variables"

    Private m_ChildItem As Object
    Private m_ParentId As Object

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Key of the parent the row belongs to; LoadChildRelations turns a Byte() value into a Guid
    ''' before lookup.
    ''' </summary>
    Public Property ParentId As Object
        Get
            Return m_ParentId
        End Get
        Set(value As Object)
            m_ParentId = value
        End Set
    End Property

    ''' <summary>
    ''' Child built from the row, attached to that parent.
    ''' </summary>
    Public Property ChildItem As Object
        Get
            Return m_ChildItem
        End Get
        Set(value As Object)
            m_ChildItem = value
        End Set
    End Property

#End Region

End Class
