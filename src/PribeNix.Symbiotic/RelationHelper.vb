' Attaches the children of one mapped relation to a batch of parents that are already loaded.
' FindRelationToLoad picks the relation by the parent's property name. BuildRelationSql asks the
' factory's relation builder for one query covering all parent keys. ProcessRelationSql runs only
' the text already stored in relationToLoad.Sql, so that text must be set before the call. It
' indexes the parents by primary key through CreateParentLookupHash and passes the reader to
' LoadChildRelations, which matches each row's parent id against that index and sets or appends
' the child.
Imports System.Collections.Concurrent
Imports System.Data.Common
Imports System.Reflection

Friend Class RelationHelper

    ''' <summary>
    ''' Private, so the class is never instantiated from outside; every member is Shared.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Scans the relations the mapper reports for parent and returns the first whose
    ''' ParentsChildPropertyName equals the given name, or Nothing when none does. A new mapper is
    ''' created on each call.
    ''' </summary>
    Public Shared Function FindRelationToLoad(factory As IDatabaseTypesFactory, parent As Object, parentsChildPropertyName As String) As DatabaseRelation

        If factory Is Nothing Then
            Throw New ArgumentNullException(NameOf(factory))
        End If

        If parent Is Nothing Then
            Throw New ArgumentNullException(NameOf(parent))
        End If

        If parentsChildPropertyName Is Nothing Then
            Throw New ArgumentNullException(NameOf(parentsChildPropertyName))
        End If

        Dim mapper = factory.CreateObjectDatabaseMapper()
        Dim relations As IList(Of DatabaseRelation) = mapper.ObtainRelations(parent)

        For i = 0 To relations.Count - 1
            Dim relation = relations(i)
            If relation.ParentsChildPropertyName = parentsChildPropertyName Then
                Return relation
            End If
        Next

        Return Nothing
    End Function


    ''' <summary>
    ''' Runs the relation SQL and attaches every returned child to its parent. The parent lookup
    ''' is built before the reader opens. The reader and the connection are closed after
    ''' LoadChildRelations, also when it throws.
    ''' </summary>
    Public Shared Sub ProcessRelationSql(factory As IDatabaseTypesFactory, primaryKeyColumn As DatabaseColumn, relationToLoad As DatabaseRelation, parents As IList(Of Object))

        If factory Is Nothing Then
            Throw New ArgumentNullException(NameOf(factory))
        End If

        If primaryKeyColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(primaryKeyColumn))
        End If

        If relationToLoad Is Nothing Then
            Throw New ArgumentNullException(NameOf(relationToLoad))
        End If

        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If

        Dim connection As DbConnection = factory.CreateConnection()
        Dim command As DbCommand = factory.CreateCommand(connection)
        command.Connection = connection

        ' This method builds no SQL, so the caller must already have stored the text here, for
        ' example the result of BuildRelationSql.
        command.CommandText = relationToLoad.Sql
        command.CommandType = CommandType.Text
        ObjectLoader.CheckSqlTracer(factory, command, "ProcessRelationSql")

        Dim parentLookupHash = CreateParentLookupHash(parents, primaryKeyColumn)

        Dim rdr As DbDataReader = CommandExecuteHelper.CommandExecuteReader(factory, CommandExecutionType.CommandRead, command, "RelationHelper.ProcessRelationSql()")
        Dim seqRdr = New SequencedDataReaderResult(rdr, relationToLoad, command.CommandText)
        Try
            LoadChildRelations(factory, seqRdr, parentLookupHash, primaryKeyColumn)
        Finally
            rdr.Close()
            connection.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Builds the child select without running it. BuildIn turns the parents' primary key values
    ''' into the IN list, and parents(0) serves as a sample parent, so parents must hold at least
    ''' one item or that index throws.
    ''' </summary>
    Public Shared Function BuildRelationSql(factory As IDatabaseTypesFactory, primaryKeyColumn As DatabaseColumn, parents As IList(Of Object), relationToLoad As DatabaseRelation) As String

        If factory Is Nothing Then
            Throw New ArgumentNullException(NameOf(factory))
        End If

        If primaryKeyColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(primaryKeyColumn))
        End If

        If relationToLoad Is Nothing Then
            Throw New ArgumentNullException(NameOf(relationToLoad))
        End If

        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If

        Dim sqlBuilder = factory.CreateRelationSqlBuilder()
        Dim inSql As String = sqlBuilder.BuildIn(parents, primaryKeyColumn)
        ' A throwaway child instance, made through its parameterless constructor, lets the builder
        ' read the child's mapping, so ChildType needs such a constructor.
        Dim childObject = Activator.CreateInstance(relationToLoad.ChildType)
        Dim sql = sqlBuilder.CreateChildrenSelectFromParents(primaryKeyColumn, relationToLoad, childObject, parents(0), inSql)

        Return sql

    End Function

    ''' <summary>
    ''' Turns each row into a RelationResult, skips rows for which that yields Nothing, and attaches
    ''' the child to the parent found by key. A parent id not in parents aborts with an exception,
    ''' and children already attached stay in place.
    ''' </summary>
    Public Shared Sub LoadChildRelations(factory As IDatabaseTypesFactory, reader As SequencedDataReaderResult, parents As ConcurrentDictionary(Of KeyAdapter, Object), parentColumn As DatabaseColumn)

        If factory Is Nothing Then
            Throw New ArgumentNullException(NameOf(factory))
        End If

        If reader Is Nothing Then
            Throw New ArgumentNullException(NameOf(reader))
        End If

        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If

        If parentColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(parentColumn))
        End If

        If parents.Count = 0 Then
            Throw New ArgumentException("Parents must contain items.", NameOf(parents))
        End If

        ' Child columns are read once from a sample instance and reused for every row.
        Dim obj = Activator.CreateInstance(reader.Relation.ChildType)
        Dim colsChild = factory.CreateObjectDatabaseMapper().ObtainColumns(obj)
        ' Holds the keys of parents that already received their single child; it is consulted only
        ' when the relation is not IsMany.
        Dim filledParents As New HashSet(Of KeyAdapter)

        Do While reader.DataReader.Read()
            Dim rr As RelationResult = DataReaderHelper.DataReaderToRelationResult(factory, reader, colsChild, parentColumn, reader.Relation.ChildType)

            If Not rr Is Nothing Then
                Dim parent As Object = Nothing

                Dim lookup = rr.ParentId
                ' A Byte() parent id becomes a Guid so it can equal keys built from the parents'
                ' Guid properties. Such an array must be exactly 16 bytes or the Guid constructor
                ' throws.
                Dim bytesValue = TryCast(rr.ParentId, Byte())

                If Not bytesValue Is Nothing Then
                    lookup = New Guid(bytesValue)
                End If

                Dim lookupKey As New KeyAdapter(lookup)

                parents.TryGetValue(lookupKey, parent)

                ' A relation that is not IsMany takes only the first row of each parent.
                If Not reader.Relation.IsMany AndAlso Not filledParents.Add(lookupKey) Then
                    Continue Do
                End If

                If Not parent Is Nothing Then

                    Dim childTypeName As String = rr.ChildItem.GetType().GetTypeInfo().Name
                    Dim perf = PerformanceTracker.CheckObjectForPerfEnlist(parent, "LoadChildRelations: (Item) : Type= " & childTypeName)

                    ' pi is resolved on the parent's runtime type for each row.
                    ' Relation.PropertyInfo is cached once on the shared relation object and only
                    ' decides whether the property is a collection.
                    Dim pi = parent.GetType.GetProperty(reader.Relation.ParentsChildPropertyName)
                    Dim value = pi.GetValue(parent, Nothing)

                    ' if pi is not a collection, then just set value
                    ' else add to collection
                    If reader.Relation.PropertyInfo Is Nothing Then
                        reader.Relation.PropertyInfo = ObjectReflector.ObtainPropertyInfo(parent, reader.Relation.ParentsChildPropertyName)
                    End If

                    ' Trace for three child rows: the first finds Nothing or an empty list, so a
                    ' new factory collection typed on the child's runtime type replaces it and
                    ' takes the child. The next two rows append, giving three items. A list that
                    ' already holds items is appended to, not replaced.
                    If ObjectReflector.IsCollectionProperty(reader.Relation.PropertyInfo.PropertyType) Then

                        Dim listInstance As IList = TryCast(value, IList)
                        If listInstance Is Nothing Then
                            value = Nothing
                        Else
                            If listInstance.Count = 0 Then
                                Dim listType As Type = rr.ChildItem.GetType
                                Dim newList = factory.CreateReturnCollection(listType)
                                pi.SetValue(parent, newList)
                                value = pi.GetValue(parent, Nothing)
                            End If
                        End If

                        If value Is Nothing Then
                            Dim listType As Type = rr.ChildItem.GetType
                            Dim newList = factory.CreateReturnCollection(listType)
                            newList.Add(rr.ChildItem)
                            pi.SetValue(parent, newList)
                        Else
                            CType(value, IList).Add(rr.ChildItem)
                        End If


                    Else
                        ' just set it
                        pi.SetValue(parent, rr.ChildItem)
                    End If

                    If Not perf Is Nothing Then
                        perf.StopClock()
                    End If
                Else
                    Throw New DatabaseParentChildRelationException("Unable to find parent : " & rr.ParentId.ToString() & " Relation table:" & reader.Relation.ParentChildRelationTableName)

                End If
            End If
        Loop

        reader.DataReader.Close()


    End Sub

    ''' <summary>
    ''' Indexes parents by the value of parentCol's mapped property, wrapped in KeyAdapter, in a
    ''' parallel loop. The PropertyInfo comes from whichever item is reached first and is used for
    ''' all items, so every parent must expose that property. When parents share a key only one is
    ''' kept, and which one is not fixed.
    ''' </summary>
    Public Shared Function CreateParentLookupHash(parents As IList, parentCol As DatabaseColumn) As ConcurrentDictionary(Of KeyAdapter, Object)

        If parents Is Nothing Then
            Throw New ArgumentNullException(NameOf(parents))
        End If

        If parentCol Is Nothing Then
            Throw New ArgumentNullException(NameOf(parentCol))
        End If

        Dim pi As PropertyInfo = Nothing

        Dim parentLookupHash = New ConcurrentDictionary(Of KeyAdapter, Object)()
        Parallel.For(0, parents.Count, Sub(index As Integer)
                                           Dim loopItem = parents(index)
                                           If pi Is Nothing Then
                                               pi = ObjectReflector.ObtainPropertyInfo(loopItem, parentCol.MappedPropertyName)
                                           End If
                                           Dim v As Object = pi.GetValue(loopItem, Nothing)
                                           Dim lookupKey As New KeyAdapter(v)
                                           If (Not parentLookupHash.ContainsKey(lookupKey)) Then
                                               parentLookupHash.TryAdd(lookupKey, loopItem)
                                           End If
                                       End Sub)

        Return parentLookupHash

    End Function


End Class
