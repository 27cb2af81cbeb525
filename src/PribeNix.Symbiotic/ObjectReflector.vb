' Reads mapping metadata from an entity object's runtime type through reflection: the columns
' declared by column attributes, the table names for reading, writing and general use, and the
' relations declared on its properties. Column and relation lists are built from property
' attributes. The read and write table lookups fall back to the general table attribute, and that
' lookup throws when the attribute is absent. When the factory enables deprecation checks, table
' and column names found are passed to a deprecation manager, except for objects that are
' themselves DeprecatedItem instances. Several lookups gather results in ConcurrentBag
' collections, some filled by Parallel.For, so returned list order is not tied to declaration
' order.
Imports System.Collections.Concurrent
Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Threading.Tasks


<CLSCompliant(True)> _
Public NotInheritable Class ObjectReflector
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, since every member is
    ''' Shared.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Reflects all mapped columns of the object through ObtainColumns, including the Oracle
    ''' sequence naming and deprecation checks it performs, then keeps only the primary-key columns.
    ''' </summary>
    Public Shared Function ObtainPrimaryKeyColumns(ByVal factory As IDatabaseTypesFactory, ByVal value As Object) As IList(Of DatabaseColumn)
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Return ObtainPrimaryKeyColumns(ObtainColumns(factory, value))
    End Function

    Private Shared Function ObtainPrimaryKeyColumnsParallel(ByVal cols As IList(Of DatabaseColumn)) As IList(Of DatabaseColumn)
        Dim bag As New ConcurrentBag(Of DatabaseColumn)

        Parallel.For(0, cols.Count, Sub(x)
                                        Dim col As DatabaseColumn = cols(x)
                                        If col.IsPrimaryKey Then
                                            bag.Add(col)
                                        End If
                                    End Sub)
        Dim o As List(Of DatabaseColumn) = bag.ToList
        Return o
    End Function

    ''' <summary>
    ''' Keeps the primary-key columns in the order they appear in cols. An empty input gives an
    ''' empty list, and the list returned is new, so callers can modify it without touching cols.
    ''' </summary>
    Public Shared Function ObtainPrimaryKeyColumns(ByVal cols As IList(Of DatabaseColumn)) As IList(Of DatabaseColumn)
        Dim o As IList(Of DatabaseColumn) = New List(Of DatabaseColumn)
        For i As Integer = 0 To cols.Count - 1
            Dim col As DatabaseColumn = cols(i)
            If col.IsPrimaryKey Then
                o.Add(col)
            End If
        Next
        Return o
    End Function

    ''' <summary>
    ''' Builds one DatabaseColumn per DatabaseColumnAttribute on each property of the object's
    ''' runtime type, so a property with two such attributes yields two columns. The result order
    ''' follows the ConcurrentBag enumeration, not property declaration order, so callers must not
    ''' rely on position.
    ''' </summary>
    Public Shared Function ObtainColumns(ByVal factory As IDatabaseTypesFactory, ByVal value As Object) As IList(Of DatabaseColumn)
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Dim bag As New ConcurrentBag(Of DatabaseColumn)
        Dim props() As System.Reflection.PropertyInfo = Nothing
        ' This placeholder is kept when no table attribute can be found. It then becomes the
        ' prefix of generated Oracle sequence names.
        Dim tableName As String = "MissingTableNameAttrinute"
        ' The table name is only needed for Oracle, where it prefixes default sequence names.
        ' ObtainWriteTableName falls back to the DatabaseTableAttribute, and the not-found
        ' exception from that fallback is swallowed so the columns can still be listed.
        If factory.DatabaseType = DatabaseType.Oracle Then
            Try
                tableName = ObtainWriteTableName(factory, value)
            Catch ex As DatabaseTableAttributeNotFoundException

            End Try

        End If

        ' GetProperties without binding flags returns public properties only, so non-public
        ' members are never mapped.
        props = value.GetType.GetProperties

        For x As Integer = 0 To props.Length - 1
            Dim prop As System.Reflection.PropertyInfo = props(x)
            Dim attribs() As Object = prop.GetCustomAttributes(GetType(DatabaseColumnAttribute), False)
            If attribs IsNot Nothing Then
                For Each attrib In attribs
                    Dim columnAttribute As DatabaseColumnAttribute = TryCast(attrib, DatabaseColumnAttribute)
                    If columnAttribute IsNot Nothing Then
                        Dim col As New DatabaseColumn(columnAttribute, prop)

                        If factory.DatabaseType = DatabaseType.Oracle Then

                            ' Only columns without an explicit sequence get a generated one. For a
                            ' write table named ORDERS the sequence becomes ORDERS_sn, and with no
                            ' table attribute it is the placeholder above followed by _sn.
                            If String.IsNullOrEmpty(col.SequenceName) = True Then
                                col.SequenceName = tableName & "_sn"
                            End If
                        End If
                        bag.Add(col)
                    End If
                Next
            End If

        Next

        ' Deprecation checks are skipped for DeprecatedItem objects themselves. The table name is
        ' looked up again here because the earlier lookup ran only for Oracle, and this lookup can
        ' itself trigger a table-name deprecation check.
        If TypeOf value Is DeprecatedItem = False Then
            If factory.CheckForDeprecatedItems = True Then
                'check columns--
                Try
                    tableName = ObtainWriteTableName(factory, value)
                Catch ex As DatabaseTableAttributeNotFoundException

                End Try

                ' Each column name is checked against the write table name, or against the
                ' placeholder when no table attribute exists.
                Dim mgr As DeprecationManager = factory.CreateDeprecationManager
                For Each col As DatabaseColumn In bag
                    mgr.CheckColumnName(tableName, col.DatabaseColumnName)
                Next
            End If
        End If
        ' Copies the bag into a plain List so the caller gets an indexable, modifiable IList.
        Dim columns As New List(Of DatabaseColumn)
        columns.AddRange(bag)
        Return columns
    End Function

    ''' <summary>
    ''' Returns True as soon as any public property carries at least one attribute of the given
    ''' type, and inherit is passed straight to GetCustomAttributes. An object with no public
    ''' properties gives False.
    ''' </summary>
    Public Shared Function ContainsAttribute(ByVal value As Object, ByVal attribute As Type, ByVal inherit As Boolean) As Boolean
        Dim props() As System.Reflection.PropertyInfo = Nothing
        props = value.GetType.GetProperties
        For x As Integer = 0 To props.Length - 1
            Dim p As System.Reflection.PropertyInfo = props(x)

            Dim a() As Object = p.GetCustomAttributes(attribute, inherit)
            If a.Length > 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first identity column in list order, or Nothing when none is marked, so callers
    ''' must handle a missing identity.
    ''' </summary>
    Public Shared Function ObtainIdentityColumn(ByVal cols As IList(Of DatabaseColumn)) As DatabaseColumn
        If cols Is Nothing Then
            Throw New ArgumentNullException("cols")
        End If
        For i As Integer = 0 To cols.Count - 1
            Dim col As DatabaseColumn = cols(i)
            If col.IsIdentityColumn Then
                Return col
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Resolves the table used for reads. This is the DatabaseReadTableAttribute name if present,
    ''' otherwise the general DatabaseTableAttribute name through ObtainTableName, which throws when
    ''' that attribute is also missing.
    ''' </summary>
    Public Shared Function ObtainReadTableName(ByVal factory As IDatabaseTypesFactory, ByVal value As Object) As String

        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Dim tables As New ConcurrentBag(Of String)

        Dim attribs() As Object = value.GetType.GetTypeInfo.GetCustomAttributes(GetType(DatabaseReadTableAttribute), False)
        If attribs IsNot Nothing Then

            ' state.Stop prevents iterations that have not started, but iterations already running
            ' may still add. With several matching attributes the bag can therefore hold more than
            ' one name, and ToList(0) takes whichever the bag yields first.
            Parallel.For(0, attribs.Count, Sub(x, state)
                                               Dim a As DatabaseReadTableAttribute = TryCast(attribs(x), DatabaseReadTableAttribute)

                                               If a IsNot Nothing Then
                                                   tables.Add(a.TableName)
                                                   state.Stop()
                                               End If
                                           End Sub)
        End If
        ' For a DeprecatedItem the read attribute is ignored entirely and the lookup drops to
        ' ObtainTableName, so such objects always resolve through the general table attribute.
        If TypeOf value Is DeprecatedItem = False Then
            If tables.Count > 0 Then
                If factory.CheckForDeprecatedItems = True Then
                    Dim mgr As DeprecationManager = factory.CreateDeprecationManager
                    mgr.CheckTableName(tables.ToList(0))
                End If
                If tables.Count > 0 Then
                    Return tables.ToList(0)
                End If
            End If
        End If
        Return ObtainTableName(factory, value)
    End Function

    ''' <summary>
    ''' Uses the same resolution as ObtainReadTableName, but for DatabaseWriteTableAttribute.
    ''' ObtainColumns relies on this method and catches the not-found exception raised by its
    ''' ObtainTableName fallback.
    ''' </summary>
    Public Shared Function ObtainWriteTableName(ByVal factory As IDatabaseTypesFactory, ByVal value As Object) As String

        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Dim tables As New ConcurrentBag(Of String)

        Dim attribs() As Object = value.GetType.GetTypeInfo.GetCustomAttributes(GetType(DatabaseWriteTableAttribute), False)
        If attribs IsNot Nothing Then
            Parallel.For(0, attribs.Count, Sub(x, state)
                                               Dim a As DatabaseWriteTableAttribute = TryCast(attribs(x), DatabaseWriteTableAttribute)

                                               If a IsNot Nothing Then
                                                   tables.Add(a.TableName)
                                                   state.Stop()
                                               End If
                                           End Sub)

        End If

        ' As with reads, a DeprecatedItem bypasses the write attribute and receives the general
        ' table name.
        If TypeOf value Is DeprecatedItem = False Then
            If tables.Count > 0 Then
                If factory.CheckForDeprecatedItems = True Then
                    Dim mgr As DeprecationManager = factory.CreateDeprecationManager
                    mgr.CheckTableName(tables.ToList(0))
                End If
                If tables.Count > 0 Then
                    Return tables.ToList(0)
                End If
            End If
        End If
        Return ObtainTableName(factory, value)
    End Function

    ''' <summary>
    ''' Resolves the DatabaseTableAttribute name and is the final fallback of the read and write
    ''' lookups. Unlike those lookups, a DeprecatedItem still gets its attribute name here, and only
    ''' the deprecation check is skipped.
    ''' </summary>
    Public Shared Function ObtainTableName(ByVal factory As IDatabaseTypesFactory, ByVal value As Object) As String

        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Dim tables As New ConcurrentBag(Of String)
        Dim attribs() As Object = value.GetType.GetTypeInfo.GetCustomAttributes(GetType(DatabaseTableAttribute), False)
        If attribs IsNot Nothing Then
            Parallel.For(0, attribs.Count, Sub(x, state)
                                               Dim a As DatabaseTableAttribute = TryCast(attribs(x), DatabaseTableAttribute)
                                               If a IsNot Nothing Then
                                                   tables.Add(a.TableName)
                                                   state.Stop()
                                               End If

                                           End Sub)
        End If
        If TypeOf value Is DeprecatedItem = False Then
            If tables.Count > 0 Then
                If factory.CheckForDeprecatedItems = True Then
                    Dim mgr As DeprecationManager = factory.CreateDeprecationManager
                    mgr.CheckTableName(tables.ToList(0))
                End If
            End If
        End If
        If tables.Count > 0 Then
            Return tables.ToList(0)
        Else
            ' Throwing rather than returning Nothing lets ObtainColumns detect a missing attribute
            ' by catching DatabaseTableAttributeNotFoundException. The message carries the full
            ' type name for diagnosis.
            Throw New DatabaseTableAttributeNotFoundException("DataBaseTableAttribute Not found on item provided. Type Name= " & value.GetType.FullName)
        End If
    End Function

    ''' <summary>
    ''' Collects one DatabaseRelation per relation attribute on each public property, running over
    ''' properties and their attributes in nested Parallel.For loops. Results are gathered in a
    ''' ConcurrentBag, so the returned order is not stable between calls.
    ''' </summary>
    Public Shared Function ObtainRelations(ByVal value As Object) As IList(Of DatabaseRelation)
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If
        Dim bag As New ConcurrentBag(Of DatabaseRelation)
        Dim props() As System.Reflection.PropertyInfo = Nothing
        props = value.GetType.GetProperties
        Parallel.For(0, props.Length, Sub(x)
                                          Dim prop As System.Reflection.PropertyInfo = props(x)
                                          Dim attribs() As Object = prop.GetCustomAttributes(GetType(DatabaseRelationAttribute), False)
                                          Dim propertyType As Type = prop.PropertyType
                                          If attribs IsNot Nothing Then

                                              Parallel.For(0, attribs.Count, Sub(y)
                                                                                 Dim relAttribute As DatabaseRelationAttribute = TryCast(attribs(y), DatabaseRelationAttribute)
                                                                                 If relAttribute IsNot Nothing Then
                                                                                     Dim rel As DatabaseRelation = BuildRelationFromPropertyInfo(prop, relAttribute, value)
                                                                                     ' Attributes that match none of the three relation
                                                                                     ' types handled by the dispatcher produce Nothing
                                                                                     ' and are dropped here.
                                                                                     If rel IsNot Nothing Then
                                                                                         ' IsMany uses the same generic name-prefix rule
                                                                                         ' as IsCollectionProperty.
                                                                                         If IsCollectionProperty(prop.PropertyType) = True Then
                                                                                             rel.IsMany = True
                                                                                         Else
                                                                                             rel.IsMany = False
                                                                                         End If
                                                                                         bag.Add(rel)
                                                                                     End If
                                                                                 End If
                                                                             End Sub)

                                          End If
                                      End Sub)
        Dim o As List(Of DatabaseRelation) = bag.ToList
        Return o
    End Function

    ''' <summary>
    ''' Returns the relations from ObtainRelations with every one marked DeferredLoad removed.
    ''' </summary>
    Public Shared Function ObtainRelationsToLoad(ByVal value As Object) As IList(Of DatabaseRelation)
        Dim o As IList(Of DatabaseRelation) = ObtainRelations(value)
        ' The loop walks backward so that removing an entry does not shift the indexes still to be
        ' visited.
        For i As Integer = o.Count - 1 To 0 Step -1
            Dim r As DatabaseRelation = o(i)
            If r.DeferredLoad = True Then
                o.Remove(r)
            End If
        Next
        Return o
    End Function

    ''' <summary>
    ''' Classification is by generic type name prefix, ignoring case. For example List(Of Order) has
    ''' the name "List`1" and counts, while an array "Order[]" or an IEnumerable does not. A type
    ''' that is not generic, such as a class named ListItem, has no item type and does not count.
    ''' </summary>
    Public Shared Function IsCollectionProperty(ByVal value As Type) As Boolean

        ' The generic check must come first, because the relation builders call
        ' GetGenericArguments()(0) whenever this returns True and need at least one type argument
        ' to exist.
        If Not value.IsGenericType Then
            Return False
        End If

        ' IList is tested on its own because its name does not start with List.
        If value.Name.StartsWith("IList", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        If value.Name.StartsWith("List", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        If value.Name.StartsWith("SymbioticList", StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Dispatches on the attribute's runtime type. Each TryCast result is a typed variable, so
    ''' overload resolution picks the specific overload at compile time instead of recursing into
    ''' this one. Table relations are tested first, then one-to-one, then one-to-many.
    ''' </summary>
    Public Shared Function BuildRelationFromPropertyInfo(ByVal prop As System.Reflection.PropertyInfo, ByVal relAttribute As DatabaseRelationAttribute, ByVal value As Object) As DatabaseRelation
        Dim tableAttribute = TryCast(relAttribute, DatabaseRelationTableAttribute)
        If tableAttribute IsNot Nothing Then
            Return BuildRelationFromPropertyInfo(prop, tableAttribute, value)
        End If

        Dim oneToOneAttribute As DatabaseRelationOneToOneAttribute = TryCast(relAttribute, DatabaseRelationOneToOneAttribute)
        If oneToOneAttribute IsNot Nothing Then
            Return BuildRelationFromPropertyInfo(prop, oneToOneAttribute, value)
        End If

        Dim oneToManyAttribute As DatabaseRelationOneToManyAttribute = TryCast(relAttribute, DatabaseRelationOneToManyAttribute)
        If oneToManyAttribute IsNot Nothing Then
            Return BuildRelationFromPropertyInfo(prop, oneToManyAttribute, value)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a single-object relation. Unlike the other builders it copies IdPropertyName and sets
    ''' no parent or child column. It runs only when a caller passes a typed
    ''' DatabaseRelationSingleObjectAttribute, because the dispatching overload never calls it.
    ''' </summary>
    Public Shared Function BuildRelationFromPropertyInfo(ByVal prop As System.Reflection.PropertyInfo, ByVal relAttribute As DatabaseRelationSingleObjectAttribute, ByVal value As Object) As DatabaseRelation
        Dim relation As New DatabaseRelation
        relation.ParentChildRelationTableName = relAttribute.TableName
        relation.DeferredLoad = relAttribute.DeferredLoad
        relation.Sql = relAttribute.RelationSql
        relation.ParentsChildPropertyName = prop.Name
        relation.RelationshipType = RelationshipType.SingleObject

        relation.IdPropertyName = relAttribute.IdPropertyName

        ' The property type is read by name from the object's runtime type. For a collection the
        ' child type is its first generic argument, so a List(Of Order) property maps to Order,
        ' while any other property maps to its own type.
        Dim pType As Type = value.GetType.GetProperty(prop.Name).PropertyType
        If IsCollectionProperty(pType) = True Then
            'is collection
            relation.ChildType = pType.GetGenericArguments()(0)
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        Else
            relation.ChildType = pType
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        End If
    End Function
    ''' <summary>
    ''' Builds a relation through a link table. It copies both the parent and child column names and
    ''' the DeleteRelationOnly flag, which the other builders leave unset.
    ''' </summary>
    Public Shared Function BuildRelationFromPropertyInfo(ByVal prop As System.Reflection.PropertyInfo, ByVal relAttribute As DatabaseRelationTableAttribute, ByVal value As Object) As DatabaseRelation
        Dim relation As New DatabaseRelation
        relation.ParentChildRelationTableName = relAttribute.TableName
        relation.DeferredLoad = relAttribute.DeferredLoad
        relation.DeleteRelationOnly = relAttribute.DeleteRelationOnly
        relation.ParentColumnName = relAttribute.ParentColumnName
        relation.ChildColumnName = relAttribute.ChildColumnName
        relation.Sql = relAttribute.RelationSql
        relation.RelationshipType = RelationshipType.RelationTable


        Dim pType As Type = value.GetType.GetProperty(prop.Name).PropertyType
        If IsCollectionProperty(pType) = True Then
            'is collection
            relation.ChildType = pType.GetGenericArguments()(0)
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        Else
            relation.ChildType = pType
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        End If
    End Function

    ''' <summary>
    ''' Builds a one-to-one relation. Only ParentColumnName is taken from the attribute, and
    ''' ChildColumnName stays unset.
    ''' </summary>
    Public Shared Function BuildRelationFromPropertyInfo(ByVal prop As System.Reflection.PropertyInfo, ByVal relAttribute As DatabaseRelationOneToOneAttribute, ByVal value As Object) As DatabaseRelation
        Dim relation As New DatabaseRelation
        relation.ParentChildRelationTableName = relAttribute.TableName
        relation.DeferredLoad = relAttribute.DeferredLoad
        relation.ParentColumnName = relAttribute.ParentColumnName
        relation.Sql = relAttribute.RelationSql
        relation.RelationshipType = RelationshipType.OneToOne

        Dim pType As Type = value.GetType.GetProperty(prop.Name).PropertyType
        If IsCollectionProperty(pType) = True Then
            'is collection
            relation.ChildType = pType.GetGenericArguments()(0)
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        Else
            relation.ChildType = pType
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        End If
    End Function
    ''' <summary>
    ''' Builds a one-to-many relation exactly as in the one-to-one case, apart from
    ''' RelationshipType. ObtainRelations later sets IsMany from the property type.
    ''' </summary>
    Public Shared Function BuildRelationFromPropertyInfo(ByVal prop As System.Reflection.PropertyInfo, ByVal relAttribute As DatabaseRelationOneToManyAttribute, ByVal value As Object) As DatabaseRelation
        Dim relation As New DatabaseRelation
        relation.ParentChildRelationTableName = relAttribute.TableName
        relation.DeferredLoad = relAttribute.DeferredLoad
        relation.ParentColumnName = relAttribute.ParentColumnName
        relation.Sql = relAttribute.RelationSql
        relation.RelationshipType = RelationshipType.OneToMany

        Dim pType As Type = value.GetType.GetProperty(prop.Name).PropertyType
        If IsCollectionProperty(pType) = True Then
            'is collection
            relation.ChildType = pType.GetGenericArguments()(0)
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        Else
            relation.ChildType = pType
            relation.ParentsChildPropertyName = prop.Name
            Return relation
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when the object's runtime type has no public property of that name.
    ''' </summary>
    Public Shared Function ObtainPropertyInfo(ByVal value As Object, ByVal propertyName As String) As System.Reflection.PropertyInfo

        Dim prop As System.Reflection.PropertyInfo = value.GetType.GetProperty(propertyName)
        Return prop
    End Function

    ''' <summary>
    ''' Reads a public property by name from the runtime type. A name with no matching property
    ''' makes GetProperty return Nothing, so the GetValue call then throws NullReferenceException.
    ''' </summary>
    Public Shared Function ObtainPropertyValue(ByVal value As Object, ByVal propertyName As String) As Object
        Dim v As Object = value.GetType.GetProperty(propertyName).GetValue(value, Nothing)
        Return v
    End Function


    ''' <summary>
    ''' Reads a mapped property, first unwrapping an IChangeTrackingAdapter so the name is looked up
    ''' on adapter.Value rather than on the adapter itself. The name must exist on that object,
    ''' because ObtainPropertyValue does not check for it.
    ''' </summary>
    Public Shared Function ObtainChangeTrackingPropertyValue(ByVal value As Object, ByVal mappedPropertyName As String) As Object
        If value Is Nothing Then
            Throw New ArgumentNullException("value")
        End If

        If mappedPropertyName Is Nothing Then
            Throw New ArgumentNullException("mappedPropertyName")
        End If


        Dim adapter As IChangeTrackingAdapter = TryCast(value, IChangeTrackingAdapter)
        If adapter IsNot Nothing Then
            Return ObtainPropertyValue(adapter.Value, mappedPropertyName)
        Else

            Return ObtainPropertyValue(value, mappedPropertyName)
        End If
    End Function


End Class
