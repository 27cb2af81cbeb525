' Generates the source text of one C# or Visual Basic class for a table. It fills tags in a class
' template file with text built from the build settings and the table's column definitions.
' BuildClass is the only public entry: it fills the class-level tags first, then reads one
' property template per included column and collects private member lines and property bodies into
' two builders that replace [PrivatePropertyMembers] and [PublicProperties]. Missing templates and
' property types are first set on the definitions through the DatabaseDefinition, so the passed
' objects are changed by the call. Each private helper returns a language-specific fragment, and
' an empty string for any language other than the two handled.
Imports System.Text
Imports PribeNix.Symbiotic

Namespace SymbioticClassBuilder
  ''' <summary>
  ''' All helpers are Shared and keep no state between calls apart from the shared indent string.
  ''' </summary>
  Public Class ClassBuilder

    ''' <summary>
    ''' Indent placed before each private member line and each property attribute line; Visual Basic
    ''' implements declarations use a tab instead.
    ''' </summary>
    Private Shared m_TabString As String = Space(4)

    ''' <summary>
    ''' Builds an individual class.
    ''' </summary>
    ''' <param name="tableDefinition">The table definition.</param>
    ''' <param name="settings">The settings.</param>
    Public Function BuildClass(tableDefinition As ITableDefinition, settings As BuildSettings, databasedef As DatabaseDefinition, mappings As IList(Of DataTypeMapSetting)) As String

      ' A table without its own class template gets the default one from the database definition,
      ' which sets ObjectTemplate on the table before the file is read below.
      If IsNothing(tableDefinition.ObjectTemplate) Then
        databasedef.SetDefaultClassTemplate(settings, tableDefinition)
      End If

      ' The whole template is read at once and every tag is swapped by plain String.Replace, so
      ' each tag is replaced at all its occurrences and a tag missing from the template is
      ' silently ignored.
      Dim result As String = System.IO.File.ReadAllText(tableDefinition.ObjectTemplate.FileName)

      Dim templateLines = result.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)
      ' The template's first line is not part of the output: every occurrence of that line's text
      ' is removed, while the line break after it stays in place.
      result = result.Replace(templateLines(0), String.Empty)

      If settings.MakeClassesPartial Then
        result = result.Replace("[IsPartial]", ObtainPartial(settings))
      Else
        result = result.Replace("[IsPartial]", String.Empty)
      End If

      ' Remembered so the C# implements list knows whether a base class already opened the colon
      ' list; see AppendDeclareImplements.
      Dim hasInherits As Boolean
      If settings.InheritsClass Then
        result = result.Replace("[Inherits_Declares]", ObtainInherits(settings))
        hasInherits = True
      Else
        result = result.Replace("[Inherits_Declares]", String.Empty)
      End If

      result = result.Replace("[Imports]", settings.LibraryImports)

      ' The same condition guards [NamespaceEnd] below, so the opening and closing namespace lines
      ' are emitted together or not at all.
      If Not IsNothing(settings.NamespaceName) AndAlso settings.IncludeNamespace Then
        Dim namespaceBegin As String = ObtainNamespaceBegin(settings)
        result = result.Replace("[NamespaceBegin]", namespaceBegin)
      Else
        result = result.Replace("[NamespaceBegin]", String.Empty)
      End If

      Dim objectAttributes = BuildObjectAttributes(settings, tableDefinition)
      result = result.Replace("[ObjectAttributes]", objectAttributes.ToString)

      result = result.Replace("[ObjectName]", tableDefinition.ObjectName)

      result = result.Replace("[TableName]", tableDefinition.Name)

      result = AppendDeclareImplements(hasInherits, result, tableDefinition, settings.Language)

      ' Implements templates are inserted as full code blocks in place of [Implements_Code], in
      ' the order of ImplementsTemplates.
      result = AppendImplementsCode(result, tableDefinition)

      Dim privatePropertyMembers As New System.Text.StringBuilder
      Dim publicProperties As New System.Text.StringBuilder
      ' Create each of the property methods

      For index = 0 To tableDefinition.Columns.Count - 1
        Dim columnDefinition = tableDefinition.Columns.Item(index)

        ' Columns with Include false add neither a private member nor a property.
        If columnDefinition.Include Then
          ' Template and type are filled on the column definition itself, so a later build of the
          ' same table finds them set and skips these calls.
          If IsNothing(columnDefinition.Template) Then
            databasedef.SetDefaultPropertyTemplate(settings, columnDefinition)
          End If

          If IsNothing(columnDefinition.PropertyType) Then
            databasedef.SetPropertyType(settings, columnDefinition, mappings)
          End If

          Dim propertyTemplate = (System.IO.File.ReadAllText(columnDefinition.Template.FileName))
          Dim propertyTemplateLines = propertyTemplate.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)

          ' Built before the tags are replaced because ObtainDatabaseColumnAttribute may set
          ' IsIdentityColumn on Oracle primary keys, and ReplacePropertyTags then writes the
          ' changed value into [IsIdentityColumn].
          Dim propertyAttributes = BuildPropertyAttributes(columnDefinition, tableDefinition, settings, databasedef.SchemaFactory.DatabaseType)

          Dim privateMember = ReplacePropertyPrivateMemberTags(propertyTemplateLines(1), columnDefinition)
          ' Each member gets its own line, so [PrivatePropertyMembers] receives one indented
          ' declaration per included column.
          privatePropertyMembers.AppendLine(m_TabString + privateMember)

          propertyTemplate = ReplacePropertyTags(String.Join(System.Environment.NewLine, propertyTemplateLines.Skip(2)), columnDefinition)

          propertyTemplate = propertyTemplate.Replace("[PropertyAttributes]", propertyAttributes.ToString)

          ' Property bodies are concatenated without a separator; any spacing between properties
          ' must come from the property templates.
          publicProperties.Append(propertyTemplate)

        End If
      Next

      result = result.Replace("[PrivatePropertyMembers]", privatePropertyMembers.ToString)

      result = result.Replace("[PublicProperties]", publicProperties.ToString)

      If Not IsNothing(settings.NamespaceName) AndAlso settings.IncludeNamespace Then
        Dim namespaceEnd As String = ObtainNamespaceEnd(settings)
        result = result.Replace("[NamespaceEnd]", namespaceEnd)
      Else
        result = result.Replace("[NamespaceEnd]", String.Empty)
      End If

      Return result

    End Function

#Region "----------------------------------     ObjectAttributes"

    ''' <summary>
    ''' Attributes come in a fixed order, Serializable, DatabaseTable, then DebuggerDisplay, and the
    ''' result has no trailing break, so the template decides what follows [ObjectAttributes].
    ''' </summary>
    Private Shared Function BuildObjectAttributes(settings As BuildSettings, tableDefinition As ITableDefinition) As StringBuilder
      Dim objectAttributes As New StringBuilder

      ' Each attribute ends without a break, and a break goes before each one that follows
      ' another, so a Visual Basic line continuation is never followed by a blank line.
      If settings.MakeClassesSerializable Then
        Dim serializable = ObtainSerializableAttribute(settings.Language)
        objectAttributes.Append(serializable)
      End If

      If settings.DontAddORMAttributes = False Then
        Dim databaseTable = ObtainDatabaseTableAttribute(settings.Language, tableDefinition.Name)
        If objectAttributes.Length > 0 Then
          objectAttributes.Append(System.Environment.NewLine)
        End If
        objectAttributes.Append(databaseTable)
      End If

      If settings.AddDebuggerDisplayAttributes Then
        If objectAttributes.Length > 0 Then
          objectAttributes.Append(System.Environment.NewLine)
        End If
        Dim debugTable = ObtainDebuggerDisplayAttribute(settings.Language, tableDefinition)
        objectAttributes.Append(debugTable)

      End If

      Return objectAttributes
    End Function

    ''' <summary>
    ''' Visual Basic forms end in a space and underscore so each attribute line continues onto the
    ''' class declaration; C# needs no continuation.
    ''' </summary>
    Private Shared Function ObtainSerializableAttribute(language As Language) As String
      Select Case language
        Case language.CSharp
          Return "[Serializable()]"
        Case language.VisualBasic
          Return "<Serializable()> _"
        Case Else
          Return String.Empty
      End Select
    End Function

    Private Shared Function ObtainDatabaseTableAttribute(language As Language, tableName As String) As String
      Select Case language
        Case language.CSharp
          Return "[DatabaseTable(""" & tableName & """)]"

        Case language.VisualBasic
          Return "<DatabaseTable(""" & tableName & """)> _"
        Case Else
          Return String.Empty
      End Select
    End Function

    ''' <summary>
    ''' Example: table Orders with primary key property Id gives DebuggerDisplay("Orders:
    ''' Id={Id}"); the double space comes from ObtainPrimaryKeys prefixing every key with a space.
    ''' </summary>
    Private Shared Function ObtainDebuggerDisplayAttribute(language As Language, tableDefinition As ITableDefinition) As String
      Dim primaryKeys = ObtainPrimaryKeys(tableDefinition)

      Select Case language
        Case language.CSharp
          Return "[DebuggerDisplay(""" & tableDefinition.Name & ": " & primaryKeys & """)]"

        Case language.VisualBasic
          Return "<DebuggerDisplay(""" & tableDefinition.Name & ": " & primaryKeys & """)> _"
        Case Else
          Return String.Empty
      End Select
    End Function

#End Region

#Region "----------------------------------------     Property Attributes"
    ''' <summary>
    ''' Relation and column attributes exclude each other: a RelationTable longer than one character
    ''' gives the relation attribute and suppresses DatabaseColumnAttribute, otherwise the column
    ''' attribute is emitted. Hashed and encrypted attributes do not depend on DontAddORMAttributes.
    ''' Every line except the column attribute ends in a break, so the result lacks a trailing break
    ''' only when the column attribute was written.
    ''' </summary>
    Private Shared Function BuildPropertyAttributes(columnDefinition As IColumnDefinition, table As ITableDefinition, settings As BuildSettings, database As DatabaseType) As StringBuilder
      Dim builder As New StringBuilder

      If Not IsNothing(columnDefinition.RelationTable) AndAlso columnDefinition.RelationTable.Length > 1 AndAlso
        settings.DontAddORMAttributes = False Then
        Dim relationAttribute = ObtainDatabaseRelationAttribute(settings.Language, columnDefinition)
        builder.AppendLine(m_TabString & relationAttribute)
      End If

      If columnDefinition.IsHashedField Then
        Dim hashedAttributeText = ObtainHashedAttribute(settings.Language, columnDefinition.HashedSaltPropertyName)
        builder.AppendLine(m_TabString & hashedAttributeText)
      End If

      If columnDefinition.EncryptField Then
        Dim encryptedFieldText = ObtainEncryptedFieldAttribute(settings.Language, columnDefinition.EncryptionConfigKeyName)
        builder.AppendLine(m_TabString & encryptedFieldText)

      End If

      If IsNothing(columnDefinition.RelationTable) OrElse columnDefinition.RelationTable.Length <= 1 Then
        If settings.DontAddORMAttributes = False Then
          Dim databaseColumn = ObtainDatabaseColumnAttribute(settings.Language, database, columnDefinition, table)
          builder.Append(m_TabString & databaseColumn)
        End If
      End If
      Return builder
    End Function

    ''' <summary>
    ''' A RelationshipType outside the three handled cases, or an unhandled language, gives an empty
    ''' string, which BuildPropertyAttributes still writes as an indented line with a break.
    ''' </summary>
    Private Shared Function ObtainDatabaseRelationAttribute(language As Language, column As IColumnDefinition) As String
      Select Case column.RelationshipType
        Case RelationshipType.OneToMany
          Select Case language
            Case language.CSharp
              ' One-to-many names both the parent and child column; one-to-one below passes only
              ' the parent column.
              Return "[DatabaseRelationOneToMany(""" & column.RelationTable & """,""" & column.RelationParentColumnName & """,""" & column.RelationChildColumnName & """, false )]"
            Case language.VisualBasic
              Return "<DatabaseRelationOneToMany(""" & column.RelationTable & """,""" & column.RelationParentColumnName & """,""" & column.RelationChildColumnName & """, false)> _"
            Case Else
              Return String.Empty
          End Select

        Case RelationshipType.OneToOne
          Select Case language
            Case language.CSharp
              Return "[DatabaseRelationOneToOne(""" & column.RelationTable & """,""" & column.RelationParentColumnName & """, false )]"
            Case language.VisualBasic
              Return "<DatabaseRelationOneToOne(""" & column.RelationTable & """,""" & column.RelationParentColumnName & """, false)> _"
            Case Else
              Return String.Empty
          End Select

        Case RelationshipType.RelationTable
          Select Case language
            Case language.CSharp
              Return "[DatabaseRelationTable(""" & column.RelationTable & """)]"
            Case language.VisualBasic
              Return "<DatabaseRelationTable(""" & column.RelationTable & """)> _"
            Case Else
              Return String.Empty
          End Select

        Case Else
          Return String.Empty
      End Select
    End Function

    Private Shared Function ObtainHashedAttribute(language As Language, saltPropertyName As String) As String
      Select Case language
        Case language.CSharp
          Return "[HashedField(""" & saltPropertyName & """)] "
        Case language.VisualBasic
          Return "<HashedField(""" & saltPropertyName & """)> _"
        Case Else
          Return String.Empty
      End Select
    End Function

    Private Shared Function ObtainEncryptedFieldAttribute(language As Language, fieldEncryptionKey As String) As String
      Select Case language
        Case language.CSharp
          Return "[EncryptedField(""" & fieldEncryptionKey & """, EncryptionSetting.KeepEncryptedAfterLoading)]"
        Case language.VisualBasic
          Return "<EncryptedField(""" & fieldEncryptionKey & """, EncryptionSetting.KeepEncryptedAfterLoading)> _"
        Case Else
          Return String.Empty
      End Select
    End Function

    ''' <summary>
    ''' Booleans differ per language: C# output lowercases them (True becomes true), while Visual
    ''' Basic keeps the Boolean.ToString text True or False.
    ''' </summary>
    Private Shared Function ObtainDatabaseColumnAttribute(language As Language, database As DatabaseType, column As IColumnDefinition, table As ITableDefinition) As String
      Select Case language
        Case language.CSharp
          ' On Oracle every primary key is treated as an identity column, and the attribute names
          ' a sequence built from the table name; for example, table ORDERS gives SEQ_ORDERS. The
          ' flag is written back to the column, so it stays set after this call.
          If database = DatabaseType.Oracle Then
            If column.IsPrimaryKey Then
              column.IsIdentityColumn = True
            End If
            Return "[DatabaseColumnAttribute(""" & column.ColumnName & """, isPrimaryKey: " & (column.IsPrimaryKey.ToString).ToLower &
    ", isIdentityColumn: " & (column.IsIdentityColumn.ToString).ToLower &
   ", sequenceName:""SEQ_" & table.Name & """)]"

          Else
            Return "[DatabaseColumnAttribute(""" & column.ColumnName & """, isPrimaryKey: " & (column.IsPrimaryKey.ToString).ToLower &
    ", isIdentityColumn: " & (column.IsIdentityColumn.ToString).ToLower & ")]"
          End If
        Case language.VisualBasic

          If database = DatabaseType.Oracle Then
            If column.IsPrimaryKey Then
              column.IsIdentityColumn = True
            End If
            Return "<DatabaseColumnAttribute(""" & column.ColumnName & """, IsIdentityColumn:=" & column.IsIdentityColumn.ToString &
          ", IsPrimaryKey:=" & column.IsPrimaryKey.ToString &
           ", SequenceName:=""SEQ_" & table.Name & """)> _"
          Else
            Return "<DatabaseColumnAttribute(""" & column.ColumnName & """, IsPrimaryKey:=" & column.IsPrimaryKey.ToString &
          ", isIdentityColumn:=" & column.IsIdentityColumn.ToString & ")> _"
          End If

        Case Else
          Return String.Empty
      End Select
    End Function

#End Region

#Region "--------------------------------------------------------------   Declare/Implement"

    ''' <summary>
    ''' Visual Basic puts each interface on its own tab-indented Implements line. C# appends to the
    ''' class header: with base class Base and interfaces IFoo and IBar, the header gets " : Base"
    ''' from ObtainInherits and " , IFoo , IBar" here; without a base class it gets " : IFoo ,
    ''' IBar". With no interfaces the tag is replaced by an empty string.
    ''' </summary>
    Private Shared Function AppendDeclareImplements(hasInherit As Boolean, data As String, value As ITableDefinition, language As Language) As String
      If language = Language.VisualBasic Then
        Dim builder As New StringBuilder

        For index = 0 To value.ImplementsTemplates.Count - 1
          Dim item = value.ImplementsTemplates(index)
          builder.AppendLine(vbTab + "Implements " + item.NameCode)
        Next
        Dim implements_declare = builder.ToString
        data = data.Replace("[Implements_Declares]", implements_declare)
        Return data
      Else
        Dim builder As New StringBuilder

        For index = 0 To value.ImplementsTemplates.Count - 1
          Dim item = value.ImplementsTemplates(index)
          If index = 0 Then
            If hasInherit Then
              builder.Append(" , ")
            Else
              builder.Append(" : ")
            End If
          Else
            builder.Append(" , ")
          End If

          builder.Append(item.NameCode)
        Next
        Dim implements_declare = builder.ToString
        data = data.Replace("[Implements_Declares]", implements_declare)
        Return data
      End If
    End Function

    ''' <summary>
    ''' Each implements template file loses its first line and the rest is appended unchanged, with
    ''' no separator between files.
    ''' </summary>
    Private Shared Function AppendImplementsCode(data As String, value As ITableDefinition) As String
      Dim builder As New StringBuilder

      For index = 0 To value.ImplementsTemplates.Count - 1
        Dim item = value.ImplementsTemplates(index)
        Dim fullText = System.IO.File.ReadAllText(item.FileName)
        Dim itemLines = fullText.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)
        Dim itemTemplate = String.Join(System.Environment.NewLine, itemLines.Skip(1))
        builder.Append(itemTemplate)
      Next
      Dim implements_code = builder.ToString
      data = data.Replace("[Implements_Code]", implements_code)
      Return data

    End Function

#End Region

#Region "----------------------------------------------------------------   Property Tags"

    ''' <summary>
    ''' Primary key and identity flags are written with Boolean.ToString, so they read True or False
    ''' regardless of the target language.
    ''' </summary>
    Private Shared Function ReplacePropertyTags(data As String, column As IColumnDefinition) As String

      data = data.Replace("[PropertyName]", column.PropertyName)
      data = data.Replace("[DatabaseColumnName]", column.ColumnName)
      data = data.Replace("[PropertyType]", column.PropertyType)
      data = data.Replace("[IsPrimaryKey]", column.IsPrimaryKey.ToString)
      data = data.Replace("[IsIdentityColumn]", column.IsIdentityColumn.ToString)
      Return data

    End Function
    ''' <summary>
    ''' Expects the member line wrapped as @[PropertyPrivateMemberFormat:...]: the prefix is removed
    ''' and the final character, the closing bracket, is cut. Example:
    ''' @[PropertyPrivateMemberFormat:Private m_[PropertyName] As [PropertyType]] with property Id
    ''' of type Integer gives Private m_Id As Integer. An empty line makes Substring throw.
    ''' </summary>
    Private Shared Function ReplacePropertyPrivateMemberTags(data As String, column As IColumnDefinition) As String
      data = data.Replace("@[PropertyPrivateMemberFormat:", String.Empty)
      data = data.Substring(0, data.Length - 1)
      data = data.Replace("[PropertyName]", column.PropertyName)
      data = data.Replace("[PropertyType]", column.PropertyType)
      Return data

    End Function

#End Region

#Region "--------------------------------------------------------------   Other Class"

    ''' <summary>
    ''' Every column flagged as primary key or identity adds " Name={Name}", the DebuggerDisplay
    ''' placeholder for that property; a table with neither gives an empty string.
    ''' </summary>
    Private Shared Function ObtainPrimaryKeys(tableDefinition As ITableDefinition) As String
      Dim primaryKey As String = String.Empty
      For index = 0 To tableDefinition.Columns.Count - 1
        Dim column = tableDefinition.Columns.Item(index)

        If column.IsPrimaryKey Or column.IsIdentityColumn Then
          primaryKey = primaryKey & " " & column.PropertyName & "={" & column.PropertyName & "}"
        End If
      Next

      Return primaryKey
    End Function

    ''' <summary>
    ''' C# opens a brace that ObtainNamespaceEnd closes; Visual Basic pairs Namespace with End
    ''' Namespace.
    ''' </summary>
    Private Shared Function ObtainNamespaceBegin(settings As BuildSettings) As String
      Select Case settings.Language
        Case Language.CSharp
          Return "namespace " & settings.NamespaceName & " {"
        Case Language.VisualBasic
          Return "Namespace " & settings.NamespaceName
        Case Else
          Return String.Empty
      End Select
    End Function

    Private Shared Function ObtainNamespaceEnd(settings As BuildSettings) As String
      Select Case settings.Language
        Case Language.CSharp
          Return "}"
        Case Language.VisualBasic
          Return "End Namespace"
        Case Else
          Return String.Empty
      End Select
    End Function

    Private Shared Function ObtainPartial(settings As BuildSettings) As String
      Select Case settings.Language
        Case Language.CSharp
          Return "partial"
        Case Language.VisualBasic
          Return "Partial"
        Case Else
          Return String.Empty
      End Select
    End Function

    ''' <summary>
    ''' The C# form starts with a space and colon so it can follow the class name directly;
    ''' AppendDeclareImplements relies on this to continue the list with commas.
    ''' </summary>
    Private Shared Function ObtainInherits(settings As BuildSettings) As String
      Select Case settings.Language
        Case Language.CSharp
          Return " : " & settings.InheritedClassName
        Case Language.VisualBasic
          Return "Inherits " & settings.InheritedClassName
        Case Else
          Return String.Empty
      End Select
    End Function

#End Region

  End Class
End Namespace
