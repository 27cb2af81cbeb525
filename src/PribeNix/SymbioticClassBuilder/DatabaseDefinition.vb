' Reads a database's schema through an ISchemaFactory and prepares it for code generation.
' Initialize loads tables, foreign keys and templates, and the members that walk tables or
' templates need it to have run first. Foreign keys are attached to the tables they reference and
' then turned into extra relation columns that point at the parent table. Template text files are
' scanned for an '@' header and sorted into interface, class and property lists. Later calls pick
' default templates per target language, map DbType values to .NET type names and give tables and
' columns word-case names.
Imports System.Data
Imports System.IO
Imports PribeNix.Symbiotic

Namespace SymbioticClassBuilder
Public Class DatabaseDefinition

    Private m_Name As String
    Private m_Connection As IDbConnection
    Private m_ConnectionString As String
    ''' <summary>
    ''' Filled by Initialize from the schema factory; ProcessRelations later adds foreign keys and
    ''' relation columns to these same table objects.
    ''' </summary>
    Private m_Tables As IList(Of ITableDefinition)
    Private m_ForeignKeys As IList(Of IForeignKeyDefinition)
    ''' <summary>
    ''' Every template found under the templates path; the interface, class and property lists below
    ''' are subsets of it, chosen by template type.
    ''' </summary>
    Private m_Templates As IList(Of TemplateInfo)
    Private m_TemplatesInterfaceImplements As New List(Of TemplateInfo)
    Private m_TemplatesClass As New List(Of TemplateInfo)
    Private m_TemplatesProperties As New List(Of TemplateInfo)
    ''' <summary>
    ''' Set only as the last step of Initialize, so it stays False if any loading step throws before
    ''' that.
    ''' </summary>
    Private m_IsValid As Boolean
    Private m_SchemaFactory As ISchemaFactory

    ''' <summary>
    ''' Returns every line, blank ones included, of a file named DatabaseConnections.txt in the
    ''' given folder, or an empty list when there is no such file; a read error is shown in a
    ''' message box and the lines read before it are kept.
    ''' </summary>
    Public Shared Function LoadConnections(ByVal path As String) As IList(Of String)
        Dim lst As New List(Of String)
        Dim files As String() = Directory.GetFiles(path, "DatabaseConnections.txt")
        For index = 0 To files.Length - 1
            Dim sr As StreamReader = Nothing
            Try
                sr = New StreamReader(files(index))
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine()
                    lst.Add(line)
                End While
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "Error loading connections: " + files(index))
            Finally
                If sr IsNot Nothing Then
                    sr.Dispose()
                End If
            End Try
        Next
        Return lst
    End Function

    Public ReadOnly Property TablesAndViews As IList(Of ITableDefinition)
        Get
            Return m_Tables
        End Get
    End Property

    Public ReadOnly Property ForeignKeys As IList(Of IForeignKeyDefinition)
        Get
            Return m_ForeignKeys
        End Get
    End Property

    Private Shared Function LoadTemplates(path As String, status As IStatusFeedbackSupport) As IList(Of TemplateInfo)
        Dim lst As New List(Of TemplateInfo)
        Dim files As String() = Directory.GetFiles(path, "*.txt")
        Dim foundTemplate As Boolean
        For index = 0 To files.Length - 1
            Try
                Using streamReader As New StreamReader(files(index))
                status.UpdateStatus("Processing template: " + files(index))
                While Not streamReader.EndOfStream
                    Dim line As String = streamReader.ReadLine()
                    If line.StartsWith("@") Then
                        Dim template As New TemplateInfo()
                        template.FileName = files(index)
                        ' Every '@' in the line is removed, not only the leading one, and the rest
                        ' is split on ':'.
                        Dim parts As String() = line.Replace("@", String.Empty).Split(":".ToArray()(0))
                        ' Enum.Parse throws for a type name it does not know, and a line with no
                        ' ':' has no parts(1); in either case the Catch below reports the file and
                        ' no template is added for it.
                        template.TemplateType = [Enum].Parse(GetType(TemplateType), parts(0))
                        template.Name = parts(1)
                        If parts.Length > 2 Then
                            template.NameCode = parts(2)
                        Else
                            template.NameCode = parts(1)
                        End If
                        If parts.Length > 3 Then
                            template.Description = parts(3)
                        Else
                            template.Description = parts(1)
                        End If
                        lst.Add(template)
                        foundTemplate = True
                    End If
                    ' Only the first header line of a file counts; the rest of the file is not
                    ' read.
                    If foundTemplate Then
                        Exit While
                    End If
                End While
                ' The flag is shared by all files, so it is cleared here before the next file is
                ' scanned.
                If foundTemplate Then
                    streamReader.Close()
                    foundTemplate = False
                End If
                End Using
            Catch ex As Exception
                MessageBox.Show("Error loading template: " + Environment.NewLine + files(index) + Environment.NewLine + ex.ToString(), "Template Error. Line= " + index.ToString())
            End Try
        Next
        Return lst
    End Function

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Public ReadOnly Property SchemaFactory As ISchemaFactory
        Get
            Return m_SchemaFactory
        End Get
    End Property

    ''' <summary>
    ''' The order of steps matters: the schema factory gets the connection string before tables and
    ''' keys are read, and names are set before ProcessRelations, so relation columns keep the
    ''' parent table's raw name as their property name. IsValid turns True only after every step has
    ''' succeeded.
    ''' </summary>
    Public Sub Initialize(schemaFactory As ISchemaFactory, ByVal databaseFactory As IDatabaseTypesFactory, ByVal templatesPath As String,
    ByVal connectionString As String, status As IStatusFeedbackSupport)

        status.UpdateStatus("Initialize connection.")
        m_ConnectionString = connectionString
        m_SchemaFactory = schemaFactory
        m_SchemaFactory.SetConnectionString(m_ConnectionString)
        databaseFactory.ConnectionString = m_ConnectionString
        status.UpdateStatus("Creating Connection.")
        m_Connection = databaseFactory.CreateConnection()

        status.UpdateStatus("Loading tables.")
        m_Tables = schemaFactory.ObtainTables()
        status.UpdateStatus("Tables found: " + m_Tables.Count.ToString())

        status.UpdateStatus("Loading foreign keys.")
        m_ForeignKeys = schemaFactory.ObtainForeignKeys()
        status.UpdateStatus("Foreign keys found: " + m_ForeignKeys.Count.ToString())

        status.UpdateStatus("Loading templates.")
        m_Templates = LoadTemplates(templatesPath, status)
        status.UpdateStatus("Templates found: " + m_Templates.Count.ToString())
        ' Splits the loaded templates into the interface, class and property lists exposed below.
        FillInterfaceTemplates()
        FillClassTemplates()
        FillPropertyTemplates()

        status.UpdateStatus("Setting default class and property names.")
        SetDefaultNames(schemaFactory.DatabaseType)

        status.UpdateStatus("Processing relationships.")
        ProcessRelations(status)

        m_IsValid = True
        status.UpdateStatus("Processing Completed.")
    End Sub

    ''' <summary>
    ''' Attaches each foreign key to the table whose Name equals the key's ReferenceTableName, then
    ''' derives relation columns from those attachments; a key whose referenced table is not loaded
    ''' is attached to no table.
    ''' </summary>
    Private Sub ProcessRelations(status As IStatusFeedbackSupport)

        For index = 0 To m_Tables.Count - 1
            Dim table As ITableDefinition = m_Tables(index)
            status.UpdateStatus("Processing relations for table: " + table.Name)

            For iFK = 0 To m_ForeignKeys.Count - 1
                Dim fk As IForeignKeyDefinition = m_ForeignKeys(iFK)
                If fk.ReferenceTableName = table.Name Then
                    table.Relations.Add(fk)
                End If
            Next

        Next

        BuildRelationColumns(m_Tables, status)

    End Sub

    ''' <summary>
    ''' Adds one navigation column per relation of each table. A parent table whose name starts with
    ''' 'rel_' in any case is treated as a link table: the column comes from another table's key to
    ''' that same link table and is OneToMany. Otherwise the column points at the parent table
    ''' itself; a parent with two or more primary keys gives IdentityOneToMany, and any other
    ''' parent, found or not, gives OneToOne.
    ''' </summary>
    Public Sub BuildRelationColumns(tables As IList(Of ITableDefinition), status As IStatusFeedbackSupport)
        For iTB = 0 To tables.Count - 1
            Dim tb As ITableDefinition = tables(iTB)
            For iRL = 0 To tb.Relations.Count - 1
                Dim rel As IForeignKeyDefinition = tb.Relations(iRL)
                If rel.ParentTableName.ToLower.StartsWith("rel_") Then
                    ' Searches the other tables, skipping tb itself, for the first key whose
                    ' parent is the same link table; when none is found, no column is added.
                    Dim fk As IForeignKeyDefinition = FindForeignKey(tables, rel.ParentTableName, tb.Name)
                    If fk IsNot Nothing Then
                        If rel.GetHashCode <> fk.GetHashCode Then
                            status.UpdateStatus("Building relations for table: " + rel.ParentTableName)
                            Dim col As IColumnDefinition = BuildColumn(fk)
                            col.RelationshipType = RelationshipType.OneToMany
                            tb.Columns.Add(col)
                        End If
                    End If
                Else
                    status.UpdateStatus("Building relations for table: " + rel.ParentTableName)
                    Dim col As IColumnDefinition = BuildColumn(rel)
                    Dim parentTable As ITableDefinition = FindTable(tables, rel.ParentTableName)
                    Dim parentKeyCount As Integer
                    ' parentKeyCount stays 0 when the parent table is not loaded, which leads to
                    ' OneToOne.
                    If parentTable IsNot Nothing Then parentKeyCount = CountPrimaryKeys(parentTable)
                    If parentKeyCount > 1 Then
                        col.RelationshipType = RelationshipType.IdentityOneToMany
                        ' Example: parent primary keys OrderId and LineNo, with the relation on
                        ' OrderId, give LineNo as the child column, because it is the parent's
                        ' first other primary key.
                        col.RelationChildColumnName = FindChildRelationColumn(parentTable, rel.ParentTableName, rel.RelationParentColumnName)
                    Else
                        col.RelationshipType = RelationshipType.OneToOne
                    End If
                    tb.Columns.Add(col)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A relation column is named after the constraint, typed DbType.Object, and takes the parent
    ''' table name as both its property type and property name; SetProperties later rewrites
    ''' PropertyType for every column, these included.
    ''' </summary>
    Private Function BuildColumn(fk As IForeignKeyDefinition) As IColumnDefinition
        Dim col As IColumnDefinition = m_SchemaFactory.CreateColumnDefinition()
        col.ColumnName = fk.ConstraintName
        col.DataType = DbType.Object
        col.PropertyType = fk.ParentTableName
        col.PropertyName = fk.ParentTableName
        col.RelationTable = fk.ReferenceTableName
        col.RelationParentColumnName = fk.RelationParentColumnName
        col.RelationChildColumnName = fk.RelationChildColumnName
        Return col
    End Function

    ''' <summary>
    ''' Returns the first primary-key column, in column order, whose name differs from parentName,
    ''' or an empty string when there is none.
    ''' </summary>
    Private Shared Function FindChildRelationColumn(table As ITableDefinition, ParentTableName As String, parentName As String) As String
        For Each col As IColumnDefinition In table.Columns
            If col.IsPrimaryKey AndAlso col.ColumnName <> parentName Then
                Return col.ColumnName
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' CountPrimaryKeys is the function's implicit return variable; it starts at 0 and grows by one
    ''' for each primary-key column.
    ''' </summary>
    Private Shared Function CountPrimaryKeys(table As ITableDefinition) As Integer
        For Each col As IColumnDefinition In table.Columns
            If col.IsPrimaryKey Then CountPrimaryKeys += 1
        Next
        Return CountPrimaryKeys
    End Function

    Private Shared Function FindTable(tables As IList(Of ITableDefinition), name As String) As ITableDefinition
        For iTB = 0 To tables.Count - 1
            Dim tb As ITableDefinition = tables(iTB)
            If tb.Name = name Then Return tb
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first relation, in table order and then relation order, whose ParentTableName
    ''' equals parentTableName, ignoring the table named skipTable; returns Nothing when none
    ''' matches.
    ''' </summary>
    Private Shared Function FindForeignKey(items As IList(Of ITableDefinition), parentTableName As String, skipTable As String) As IForeignKeyDefinition
        For iTB = 0 To items.Count - 1
            Dim tb As ITableDefinition = items(iTB)
            If tb.Name <> skipTable Then
                For iFK = 0 To tb.Relations.Count - 1
                    Dim fk As IForeignKeyDefinition = tb.Relations(iFK)
                    If fk.ParentTableName = parentTableName Then Return fk
                Next
            End If
        Next
        Return Nothing
    End Function

    Public ReadOnly Property InterfaceTemplates As IList(Of TemplateInfo)
        Get
            Return m_TemplatesInterfaceImplements
        End Get
    End Property

    ''' <summary>
    ''' Interface templates are those of type Interface1, kept in the order of m_Templates.
    ''' </summary>
    Private Sub FillInterfaceTemplates()
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)
            If template.TemplateType = TemplateType.Interface1 Then
                m_TemplatesInterfaceImplements.Add(template)
            End If
        Next
    End Sub

    Public ReadOnly Property TemplatesProperties As IList(Of TemplateInfo)
        Get
            Return m_TemplatesProperties
        End Get
    End Property

    Private Sub FillClassTemplates()
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)
            If template.TemplateType = TemplateType.Class Then
                m_TemplatesClass.Add(template)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Column templates and the three relation template types all count as property templates.
    ''' </summary>
    Private Sub FillPropertyTemplates()
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)
            If template.TemplateType = TemplateType.Column Or template.TemplateType = TemplateType.RelationChildOneToMany _
                    Or template.TemplateType = TemplateType.RelationParentOneToOne Or
                    template.TemplateType = TemplateType.RelationParentIdentityOneToMany Then
                m_TemplatesProperties.Add(template)
            End If
        Next
    End Sub

    Public ReadOnly Property ClassTemplates As IList(Of TemplateInfo)
        Get
            Return m_TemplatesClass
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return m_IsValid
        End Get
    End Property

    ''' <summary>
    ''' Replaces each table's ObjectName and each column's PropertyName with a word-case form of the
    ''' raw name, overwriting any earlier value.
    ''' </summary>
    Public Sub SetDefaultNames(database As DatabaseType)
        For index = 0 To m_Tables.Count - 1
            Dim table As ITableDefinition = m_Tables(index)
            table.ObjectName = FixWordCase(table.Name)
            For iCol = 0 To table.Columns.Count - 1
                Dim col As IColumnDefinition = table.Columns(iCol)
                col.PropertyName = FixWordCase(col.ColumnName)
            Next
        Next
    End Sub

    Public Property DefaultPropertyTemplate As TemplateInfo

    ''' <summary>
    ''' Upper-cases the character after each underscore and then drops all underscores: 'Order_item'
    ''' gives 'OrderItem', 'a__b' gives 'aB', and a trailing underscore is simply removed.
    ''' </summary>
    Private Shared Function FixWordCaseUnderscoresAndCase(ByVal value As String) As String
        Dim items As Char() = value.ToCharArray()
        For index = 0 To items.Length - 1
            If CStr(items(index)) = "_" Then
                If index + 1 < items.Length Then
                    items(index + 1) = Char.ToUpper(items(index + 1))
                End If
            End If
        Next
        value = New String(items)
        Return value.Replace("_", "")
    End Function


    ''' <summary>
    ''' Lower-cases the whole name, upper-cases its first letter and, if underscores remain, applies
    ''' the underscore rule: 'ORDER_ITEM' becomes 'Order_item' and then 'OrderItem', while
    ''' 'CustomerID' becomes 'Customerid'. The value needs at least one character, because index 0
    ''' is written.
    ''' </summary>
    Private Shared Function FixWordCase(ByVal value As String) As String
        value = value.ToLower()
        Dim characters As Char() = value.ToCharArray()
        characters(0) = Char.ToUpper(characters(0))
        value = New String(characters)
        If value.Contains("_") Then
            value = FixWordCaseUnderscoresAndCase(value)
        End If
        Return value
    End Function

    ''' <summary>
    ''' Gives every table the language's default class template and every column a property
    ''' template. A column whose RelationTable is longer than one character gets the default
    ''' relation template for its relationship type; any other column gets DefaultPropertyTemplate,
    ''' which is Nothing unless a caller has set it.
    ''' </summary>
    Public Sub SetDefaultTemplates(settings As BuildSettings)
        For index = 0 To m_Tables.Count - 1
            Dim tb As ITableDefinition = m_Tables(index)

            SetDefaultClassTemplate(settings, tb)

            For iCol = 0 To tb.Columns.Count - 1
                Dim cd As IColumnDefinition = tb.Columns(iCol)
                If cd.RelationTable IsNot Nothing AndAlso cd.RelationTable.Length > 1 Then
                    Dim TemplateInfo As TemplateInfo = ObtainDefaultTemplateRelationProperty(settings.Language, cd)
                    cd.Template = TemplateInfo
                Else
                    cd.Template = DefaultPropertyTemplate
                End If
            Next
        Next
    End Sub

    Public Sub SetDefaultClassTemplate(settings As BuildSettings, tb As ITableDefinition)
        Dim TemplateClass As TemplateInfo = ObtainDefaultTemplateClass(settings.Language)
        tb.ObjectTemplate = TemplateClass
    End Sub

    ''' <summary>
    ''' Unlike SetDefaultTemplates, a plain column here gets the language's default Column template
    ''' from the loaded templates rather than DefaultPropertyTemplate.
    ''' </summary>
    Public Sub SetDefaultPropertyTemplate(settings As BuildSettings, cd As IColumnDefinition)
        If cd.RelationTable IsNot Nothing AndAlso cd.RelationTable.Length > 1 Then
            Dim TemplateInfo As TemplateInfo = ObtainDefaultTemplateRelationProperty(settings.Language, cd)
            cd.Template = TemplateInfo
        Else
            Dim TemplateInfo As TemplateInfo = ObtainDefaultTemplateProperty(settings.Language)
            cd.Template = TemplateInfo
        End If
    End Sub

    ''' <summary>
    ''' Rewrites PropertyType for every column of every table, relation columns included, and
    ''' fetches the mapping list again for each column.
    ''' </summary>
    Public Sub SetProperties(settings As BuildSettings)
        For index = 0 To m_Tables.Count - 1
            Dim tb As ITableDefinition = m_Tables(index)
            For iCol = 0 To tb.Columns.Count - 1
                Dim cd As IColumnDefinition = tb.Columns(iCol)
                Dim maps As IList(Of DataTypeMapSetting) = FormCodeConfigure.ObtainDataTypeMappings
                SetPropertyType(settings, cd, maps)

            Next
        Next
    End Sub

    ''' <summary>
    ''' Example: with the option on and a nullable column whose mapping yields 'int', C# output
    ''' becomes 'int?' and Visual Basic output becomes 'Nullable(Of int)'. A type named 'string', in
    ''' any case, is never wrapped.
    ''' </summary>
    Public Sub SetPropertyType(settings As BuildSettings, cd As IColumnDefinition, maps As IList(Of DataTypeMapSetting))
        cd.PropertyType = ConvertDatabaseTypeToDotNetType(cd.DataType, settings.Language, maps)
        'System.Nullable(Of Short)
        If settings.MakeNullableColumnsNullableTypes AndAlso cd.IsNullable AndAlso cd.PropertyType.ToLower <> "string" Then
            If settings.Language = Symbiotic.Language.CSharp Then
                cd.PropertyType += "?"
            Else
                cd.PropertyType = "Nullable(Of " + cd.PropertyType + ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The lookup key is the DbType name in lower case plus '_cs' for C# or '_vb' for any other
    ''' language, so DbType.Int32 in C# looks for 'int32_cs'. Keys compare case-insensitively, the
    ''' first matching row wins, and no match gives 'object'.
    ''' </summary>
    Private Shared Function ConvertDatabaseTypeToDotNetType(datatype As DbType, language As Language, mappings As IList(Of DataTypeMapSetting)) As String
        For index = 0 To mappings.Count - 1
            Dim map As DataTypeMapSetting = mappings(index)
            Dim lookupKey As String = datatype.ToString.ToLower()
            If language = Symbiotic.Language.CSharp Then
                lookupKey += "_cs"
            Else
                lookupKey += "_vb"
            End If
            If lookupKey = map.DatabaseType.ToLower() Then
                Return map.DotNetType
            End If
        Next
        Return "object"
    End Function

    ''' <summary>
    ''' Returns the first Class template whose name starts with 'default c#' or 'default vb' (any
    ''' case), according to the language, or Nothing; a language other than C# or Visual Basic never
    ''' matches.
    ''' </summary>
    Private Function ObtainDefaultTemplateClass(language As Language) As TemplateInfo
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)
            If template.TemplateType = TemplateType.Class Then
                Select Case language
                    Case Symbiotic.Language.CSharp
                        If template.Name.ToLower.StartsWith("default c#") Then Return template
                    Case Symbiotic.Language.VisualBasic
                        If template.Name.ToLower.StartsWith("default vb") Then Return template
                End Select
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as the default class template, but over Column templates.
    ''' </summary>
    Public Function ObtainDefaultTemplateProperty(language As Language) As TemplateInfo
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)
            If template.TemplateType = TemplateType.Column Then
                Select Case language
                    Case Symbiotic.Language.CSharp
                        If template.Name.ToLower.StartsWith("default c#") Then Return template
                    Case Symbiotic.Language.VisualBasic
                        If template.Name.ToLower.StartsWith("default vb") Then Return template
                End Select
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Pairs the column's relationship type with a template type: IdentityOneToMany with
    ''' RelationParentIdentityOneToMany, OneToOne with RelationParentOneToOne and OneToMany with
    ''' RelationChildOneToMany, while any other relationship type gets Nothing. Among the matching
    ''' templates, the first one with the language's 'default' name prefix wins.
    ''' </summary>
    Private Function ObtainDefaultTemplateRelationProperty(language As Language, column As IColumnDefinition) As TemplateInfo
        For index = 0 To m_Templates.Count - 1
            Dim template As TemplateInfo = m_Templates(index)

            Select Case column.RelationshipType
                Case RelationshipType.IdentityOneToMany
                    If template.TemplateType <> TemplateType.RelationParentIdentityOneToMany Then Continue For
                Case RelationshipType.OneToOne
                    If template.TemplateType <> TemplateType.RelationParentOneToOne Then Continue For
                Case RelationshipType.OneToMany
                    If template.TemplateType <> TemplateType.RelationChildOneToMany Then Continue For
                Case Else
                    Continue For
            End Select

            Select Case language
                Case Symbiotic.Language.CSharp
                    If template.Name.ToLower.StartsWith("default c#") Then Return template
                Case Symbiotic.Language.VisualBasic
                    If template.Name.ToLower.StartsWith("default vb") Then Return template
            End Select
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Does nothing before Initialize has loaded the tables.
    ''' </summary>
    Public Sub IncludeAllTables(value As Boolean)
        If m_Tables Is Nothing = False Then
            For iTable = 0 To m_Tables.Count - 1
                m_Tables(iTable).Include = value
            Next
        End If
    End Sub

    ''' <summary>
    ''' A Nothing table is ignored.
    ''' </summary>
    Public Sub IncludeAllColumns(value As Boolean, table As ITableDefinition)
        If table Is Nothing = False Then
            For index = 0 To table.Columns.Count - 1
                table.Columns(index).Include = value
            Next
        End If
    End Sub

End Class
End Namespace
