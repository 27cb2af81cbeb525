Imports System.Data.Common
Imports System.Reflection
Imports System.Text
Imports PribeNix.Symbiotic.DataProvider

''' <summary>
''' Builds the select that loads a relation's children for a list of parents. The select gives the
''' child's mapped columns and the parent's key under ParentKeyAlias; the parent table is aliased
''' with ObtainSuffixParent and the child table with ObtainSuffixChild.
''' </summary>
<CLSCompliant(True)>
Public Class RelationSqlBuilderSqlServer
    Implements IRelationSqlBuilder

    ''' <summary>
    ''' The name the parent's key is selected under, read by DataReaderHelper.
    ''' </summary>
    Public Const ParentKeyAlias As String = "RelationParentId"

    ''' <summary>
    ''' The factory is where the mapper, the value appender and parameter creation come from. The
    ''' SQL builder makes column names safe and names parameters. Both fields are set only by the
    ''' constructor.
    ''' </summary>
    Private m_Factory As IDatabaseTypesFactory
    Private m_SqlBuilder As ISqlBuilder

    ''' <summary>
    ''' Neither argument is checked here, so a Nothing factory only fails once Factory is used.
    ''' </summary>
    Public Sub New(factory As IDatabaseTypesFactory, sqlBuilder As ISqlBuilder)
        m_Factory = factory
        m_SqlBuilder = sqlBuilder
    End Sub

    Public ReadOnly Property Factory As IDatabaseTypesFactory
        Get
            Return m_Factory
        End Get
    End Property

    Public Function ObtainSqlBuilder() As ISqlBuilder
        Return m_SqlBuilder
    End Function

    ''' <summary>
    ''' The suffixes are appended to table names to form aliases, so "Order" becomes "Order_p" and
    ''' "Order_c". Because they differ, the two aliases stay apart even when the parent and child
    ''' tables are the same.
    ''' </summary>
    Public Overridable Function ObtainSuffixParent() As String
        Return "_p"
    End Function

    Public Overridable Function ObtainSuffixChild() As String
        Return "_c"
    End Function

    ''' <summary>
    ''' The parents' key values as SQL literals, comma separated.
    ''' </summary>
    Protected Overridable Function BuildIn(parents As IList, primaryKeyColumn As DatabaseColumn) As String Implements IRelationSqlBuilder.BuildIn
        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If
        If primaryKeyColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(primaryKeyColumn))
        End If

        Dim sb As New StringBuilder
        ' The appender comes from the factory, so the key literals follow that factory's dialect.
        Dim sva As ISqlValueAppender = Factory.CreateSqlAppender
        ' Keys 1, 2 and 3 give "1, 2, 3", and string keys come out quoted, as in "'a', 'b'". An
        ' empty list gives an empty string.
        For i As Integer = 0 To parents.Count - 1
            If i > 0 Then
                sb.Append(", ")
            End If
            sva.AppendValue(ObjectReflector.ObtainPropertyValue(parents(i), primaryKeyColumn.MappedPropertyName), sb)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' inSql is the key list that BuildIn produces. parent and childObject are used only to look up
    ''' table names and the child's columns.
    ''' </summary>
    Public Overridable Function CreateChildrenSelectFromParents(primaryKeyColumn As DatabaseColumn, relation As DatabaseRelation, childObject As Object, parent As Object, inSql As String) As String Implements IRelationSqlBuilder.CreateChildrenSelectFromParents
        Dim mapper As IObjectDatabaseMapper = Factory.CreateObjectDatabaseMapper()
        Dim parentTable As String = mapper.ObtainReadTableName(parent)
        Dim childTable As String = mapper.ObtainReadTableName(childObject)
        Dim parentAlias As String = parentTable & ObtainSuffixParent()
        Dim childAlias As String = childTable & ObtainSuffixChild()
        ' This alias-qualified parent key is used in the select list, in the join and in the where
        ' clause.
        Dim parentKey As String = parentAlias & "." & primaryKeyColumn.DatabaseColumnName

        Dim sb As New StringBuilder(" Select ")
        ' Each child column is followed by ", ", and the parent key appended next closes the list.
        ' Only column names pass through ObtainReservedNameSafeColumnName; table names and
        ' relation column names are used as given.
        For Each col As DatabaseColumn In mapper.ObtainColumns(childObject)
            sb.Append(childAlias & "." & m_SqlBuilder.ObtainReservedNameSafeColumnName(col.DatabaseColumnName) & ", ")
        Next
        sb.Append(parentKey & " as " & ParentKeyAlias)
        sb.Append(" from " & parentTable & " " & parentAlias)

        ' For OneToMany and OneToOne, the child table holds ParentColumnName. With tables Order
        ' and Line, ParentColumnName OrderId, key Id and inSql "1, 2", the result is "Select ...
        ' from Order Order_p inner join Line Line_c on Line_c.OrderId = Order_p.Id where
        ' Order_p.Id in (1, 2)".
        Select Case relation.RelationshipType
            Case RelationshipType.OneToMany, RelationshipType.OneToOne
                sb.Append(" inner join " & childTable & " " & childAlias & " on " & childAlias & "." & relation.ParentColumnName & " = " & parentKey)
            ' This case joins through the link table without an alias. An empty ParentColumnName
            ' falls back to the parent key column, and an empty ChildColumnName falls back to the
            ' child's first primary key column.
            Case RelationshipType.RelationTable
                Dim relationTable As String = relation.ParentChildRelationTableName
                Dim childKey As DatabaseColumn = mapper.ObtainPrimaryKeyColumns(childObject)(0)
                Dim parentColumn As String = If(String.IsNullOrEmpty(relation.ParentColumnName), primaryKeyColumn.DatabaseColumnName, relation.ParentColumnName)
                Dim childColumn As String = If(String.IsNullOrEmpty(relation.ChildColumnName), childKey.DatabaseColumnName, relation.ChildColumnName)
                sb.Append(" inner join " & relationTable & " on " & relationTable & "." & parentColumn & " = " & parentKey)
                sb.Append(" inner join " & childTable & " " & childAlias & " on " & childAlias & "." & childKey.DatabaseColumnName & " = " & relationTable & "." & childColumn)
            ' IdentityOneToMany, SingleObject and any other value end up here.
            Case Else
                Throw New InvalidRelationshipTypeException("Relationship type not supported: " & relation.RelationshipType.ToString & " Property: " & relation.ParentsChildPropertyName)
        End Select

        sb.Append(" where " & parentKey & " in (" & inSql & ")")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The name is the SQL builder's parameter name for col plus suffix. The value is read as the
    ''' change-tracking property value, and Nothing becomes DBNull. A property whose type derives
    ''' from Enum is stored as an Integer.
    ''' </summary>
    Protected Overridable Function CreateParameter(factory As IDatabaseTypesFactory, command As DbCommand, col As DatabaseColumn, ByVal value As Object, suffix As String) As DbParameter
        Dim param As DbParameter = factory.CreateParameter(command, ObtainSqlBuilder.CreateParameterName(col) & suffix, factory.PropertyTypeToDatabaseType(col))
        param.Direction = ParameterDirection.Input
        Dim paramValue As Object = ObjectReflector.ObtainChangeTrackingPropertyValue(value, col.MappedPropertyName)
        If paramValue Is Nothing Then
            paramValue = DBNull.Value
        End If
        If col.PropertyInfo.PropertyType.GetTypeInfo.BaseType.Name.ToLower = "enum" Then
            param.Value = CInt(paramValue)
        Else
            param.Value = paramValue
        End If
        Return param
    End Function

End Class
