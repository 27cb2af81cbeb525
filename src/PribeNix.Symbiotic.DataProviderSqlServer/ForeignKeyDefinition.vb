' Holds one foreign-key column pairing read from SQL Server's catalog views: the constraint, the
' parent table and column, and the referenced table and column. Properties carrying
' DatabaseColumnAttribute name the result column each is filled from, matching the aliases in the
' foreign-key query in SchemaFactorySqlServer. ConstraintName is also derived when ConstraintId is
' set, so whichever of the two is assigned last decides the name.
Option Strict On

''' <summary>
''' Shows the parent and referenced table names and ids in the debugger without expanding the
''' object.
''' </summary>
<System.Diagnostics.DebuggerDisplay("ForeignKeyDefinition: {m_ParentTableName} pid={m_ParentTableId} pci={m_ParentColumnId} rt={m_ReferenceTableName} rti={m_ReferenceTableId} rci={m_ReferenceColumnId}")> _
Public Class ForeignKeyDefinition
  Implements IForeignKeyDefinition

  Public Sub New()
  End Sub

  Private m_ConstraintId As Integer
  Private m_ConstraintName As String
  Private m_ParentColumnId As Integer
  Private m_ParentTableId As Integer
  Private m_ParentTableName As String
  Private m_ReferenceColumnId As Integer
  Private m_ReferenceTableId As Integer
  Private m_ReferenceTableName As String
  Private m_ParentColumnName As String
  ''' <summary>
  ''' Both column names are held as text, so callers can use them without looking columns up by id.
  ''' </summary>
  Private m_ChildColumnName As String

  Public Property ConstraintName As String Implements IForeignKeyDefinition.ConstraintName
      Get
          Return m_ConstraintName
      End Get
      Set(ByVal value As String)
          m_ConstraintName = value
      End Set
  End Property

  ''' <summary>
  ''' Maps to sys.foreign_key_columns.constraint_object_id; this is a number, not the constraint's
  ''' name.
  ''' </summary>
  <DatabaseColumnAttribute("constraint_object_id")> _
  Public Property ConstraintId As Integer
      Get
          Return m_ConstraintId
      End Get
      Set(ByVal value As Integer)
          ' We are passed the ConstraintId, but we want to use the name to label the foreign key constraint
          ' for SqlServer. Note that we are passed a ConstraintId that already exists in the database as the 
          ' constraint already exists. Therefore, to make the name unique just use the "FK_Relation" as a 
          ' prefix and it will become unique.
          m_ConstraintId = value
          ' The catalog id is turned into a label, e.g. an id of 12345 gives
          ' "FK_Relation_ID_12345". A later ConstraintName assignment replaces it.
          m_ConstraintName = "FK_Relation_ID_" & m_ConstraintId.ToString()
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

  ''' <summary>
  ''' Filled from pt.name, the table that owns the foreign key column (fk.parent_object_id).
  ''' </summary>
  <DatabaseColumnAttribute("ParentTable")> _
  Public Property ParentTableName As String Implements IForeignKeyDefinition.ParentTableName
      Get
          Return m_ParentTableName
      End Get
      Set(ByVal value As String)
          m_ParentTableName = value
      End Set
  End Property

  <DatabaseColumnAttribute("referenced_column_id")> _
  Public Property ReferenceColumnId As Integer Implements IForeignKeyDefinition.ReferenceColumnId
      Get
          Return m_ReferenceColumnId
      End Get
      Set(ByVal value As Integer)
          m_ReferenceColumnId = value
      End Set
  End Property

  ''' <summary>
  ''' The query aliases fk.referenced_object_id as ReferencedTableId to match this attribute.
  ''' </summary>
  <DatabaseColumnAttribute("ReferencedTableId")> _
  Public Property ReferenceTableId As Integer Implements IForeignKeyDefinition.ReferenceTableId
      Get
          Return m_ReferenceTableId
      End Get
      Set(ByVal value As Integer)
          m_ReferenceTableId = value
      End Set
  End Property

  ''' <summary>
  ''' Filled from ct.name, the table the key points to.
  ''' </summary>
  <DatabaseColumnAttribute("ReferencedTable")> _
  Public Property ReferenceTableName As String Implements IForeignKeyDefinition.ReferenceTableName
      Get
          Return m_ReferenceTableName
      End Get
      Set(ByVal value As String)
          m_ReferenceTableName = value
      End Set
  End Property


  ''' <summary>
  ''' In the shown query, child_col is COL_NAME of the referenced table and column, so this holds
  ''' the referenced side's column name.
  ''' </summary>
  <DatabaseColumnAttribute("child_col")> _
  Public Property RelationChildColumnName As String Implements IForeignKeyDefinition.RelationChildColumnName
      Get
          Return m_ChildColumnName
      End Get
      Set(ByVal Value As String)
          m_ChildColumnName = Value
      End Set
  End Property


  ''' <summary>
  ''' In the shown query, parent_col is COL_NAME of the parent table and column, i.e. the column
  ''' holding the foreign key.
  ''' </summary>
  <DatabaseColumnAttribute("parent_col")> _
  Public Property RelationParentColumnName As String Implements IForeignKeyDefinition.RelationParentColumnName
      Get
          Return m_ParentColumnName
      End Get
      Set(ByVal Value As String)
          m_ParentColumnName = Value
      End Set
  End Property
End Class
