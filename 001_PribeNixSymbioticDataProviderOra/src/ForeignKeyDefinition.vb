' One row of SchemaFactoryOracle's foreign key query: a key column of the parent table and the table it references.
<System.Diagnostics.DebuggerDisplay("ForeignKeyDefinition: {m_ParentTableName} rt={m_ReferenceTableName} {m_ConstraintName}")>
Public Class ForeignKeyDefinition
    Implements IForeignKeyDefinition

    Private m_ConstraintName As String
    Private m_ParentColumnId As Integer
    Private m_ParentTableId As Integer
    Private m_ParentTableName As String
    Private m_ReferenceColumnId As Integer
    Private m_ReferenceTableId As Integer
    Private m_ReferenceTableName As String
    Private m_RelationChildColumnName As String
    Private m_RelationParentColumnName As String

    Public Property ConstraintName As String Implements IForeignKeyDefinition.ConstraintName
        Get
            Return m_ConstraintName
        End Get
        Set(ByVal value As String)
            m_ConstraintName = value
        End Set
    End Property

    Public Property ParentColumnId As Integer Implements IForeignKeyDefinition.ParentColumnId
        Get
            Return m_ParentColumnId
        End Get
        Set(ByVal value As Integer)
            m_ParentColumnId = value
        End Set
    End Property

    Public Property ParentTableId As Integer Implements IForeignKeyDefinition.ParentTableId
        Get
            Return m_ParentTableId
        End Get
        Set(ByVal value As Integer)
            m_ParentTableId = value
        End Set
    End Property

    <DatabaseColumnAttribute("parenttable")>
    Public Property ParentTableName As String Implements IForeignKeyDefinition.ParentTableName
        Get
            Return m_ParentTableName
        End Get
        Set(ByVal value As String)
            m_ParentTableName = value
        End Set
    End Property

    Public Property ReferenceColumnId As Integer Implements IForeignKeyDefinition.ReferenceColumnId
        Get
            Return m_ReferenceColumnId
        End Get
        Set(ByVal value As Integer)
            m_ReferenceColumnId = value
        End Set
    End Property

    Public Property ReferenceTableId As Integer Implements IForeignKeyDefinition.ReferenceTableId
        Get
            Return m_ReferenceTableId
        End Get
        Set(ByVal value As Integer)
            m_ReferenceTableId = value
        End Set
    End Property

    <DatabaseColumnAttribute("referencetable")>
    Public Property ReferenceTableName As String Implements IForeignKeyDefinition.ReferenceTableName
        Get
            Return m_ReferenceTableName
        End Get
        Set(ByVal value As String)
            m_ReferenceTableName = value
        End Set
    End Property

    Public Property RelationChildColumnName As String Implements IForeignKeyDefinition.RelationChildColumnName
        Get
            Return m_RelationChildColumnName
        End Get
        Set(ByVal value As String)
            m_RelationChildColumnName = value
        End Set
    End Property

    <DatabaseColumnAttribute("column_name")>
    Public Property RelationParentColumnName As String Implements IForeignKeyDefinition.RelationParentColumnName
        Get
            Return m_RelationParentColumnName
        End Get
        Set(ByVal value As String)
            m_RelationParentColumnName = value
        End Set
    End Property


End Class
