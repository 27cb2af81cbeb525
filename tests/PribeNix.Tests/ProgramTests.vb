Imports System.Windows.Forms
Imports Microsoft.CodeAnalysis
Imports PribeNix
Imports PribeNix.Symbiotic
Imports PribeNix.SymbioticClassBuilder

''' <summary>
''' A fresh profile for the code generator: its settings and its ApplicationData folder, seeded with the
''' shipped templates and DatabaseConnections.txt as the start command seeds it, and the tables it reads
''' on a SQLite file and on MariaDB.
''' </summary>
Public Class ProgramProfile
    Implements IDisposable

    ''' <summary>
    ''' Each fixture instance gets its own temporary folder, named by a GUID in "N" form (32 hex
    ''' digits without hyphens), so runs never share settings or files.
    ''' </summary>
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "pribenix-program-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Config As String = Path.Combine(Home, "config")
    ''' <summary>
    ''' The SQLite file sits inside Home, so deleting Home in Dispose also removes the database.
    ''' </summary>
    Public ReadOnly Sqlite As String = "Data Source=" & Path.Combine(Home, "program.db")

    ''' <summary>
    ''' The order matters: the factories folder must be reachable before any provider loads,
    ''' leftovers are cleared before tables are created, and the XDG variables are set before any
    ''' form reads its folders.
    ''' </summary>
    Public Sub New()
        ' Mono gives the test domain its base directory without a closing "/", so the program's
        ' BaseDirectory & "DatabaseTypesFactories\" names a folder beside the output folder: link it.
        Dim base = AppDomain.CurrentDomain.BaseDirectory
        ' The link is made only once; a later fixture in the same output folder finds it and skips
        ' this step.
        If Not Directory.Exists(base & "DatabaseTypesFactories") Then
            ' WaitForExit makes sure the link exists before the providers below look for their
            ' factories; the quotes keep paths that contain spaces whole.
            Process.Start("ln", $"-s ""{Path.Combine(base, "DatabaseTypesFactories")}"" ""{base}DatabaseTypesFactories""").WaitForExit()
        End If
        ' Dispose here drops any tables that an earlier run left on the shared MySql server,
        ' because the create statements below have no "if not exists" and would fail on them.
        Dispose()
        ' These are process-wide, so every FormCodeConfigure made later in this process keeps its
        ' settings under Home; the start test finds user.config under Home/data.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Home, "data"))
        Directory.CreateDirectory(Config)
        ' Config is fresh, so File.Copy, which does not overwrite here, meets no existing names;
        ' the tests expect the templates folder to be Config plus "\".
        For Each template In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates"))
            File.Copy(template, Path.Combine(Config, Path.GetFileName(template)))
        Next
        ' The line order is the order the connection dialog lists them in, which the open-database
        ' test asserts: SQLite first, then MySql.
        File.WriteAllLines(Path.Combine(Config, "DatabaseConnections.txt"), {Sqlite, TestSettings.MySql})
        ' The SQLite tables have no foreign keys, and the customer's four columns are created in
        ' the order the column grid is expected to show them.
        ExecuteOn(TypesFactory("Sqlite", Sqlite),
                  "create table program_customer (customer_id integer primary key, full_name varchar(50) not null, credit decimal, created datetime)",
                  "create table program_order (order_id integer primary key, customer_id integer, amount float)")
        ' Parents are created before the tables that reference them; these foreign keys give the
        ' MySql program_customer the OneToMany and OneToOne relation columns that the settings and
        ' compile tests expect.
        ExecuteOn(TypesFactory("MySql", TestSettings.MySql),
                  "create table program_customer (customer_id int auto_increment primary key, full_name varchar(50) not null)",
                  "create table program_order (order_id int auto_increment primary key, customer_id int, receipt blob, constraint fk_program_order_customer foreign key (customer_id) references program_customer (customer_id))",
                  "create table rel_program_link (customer_id int references program_customer (customer_id), order_id int references program_order (order_id))")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tables are dropped child-first, because MySql refuses to drop a table that another
        ' table's foreign key still references; "if exists" keeps the very first run from failing.
        ExecuteOn(TypesFactory("MySql", TestSettings.MySql), "drop table if exists rel_program_link", "drop table if exists program_order", "drop table if exists program_customer")
        If Directory.Exists(Home) Then Directory.Delete(Home, True)
    End Sub

    ''' <summary>The provider of that name, as the connection form finds it in DataProviders beside the program.</summary>
    Public Shared Function Schema(name As String) As ISchemaFactory
        ' The folder is scanned for providers that implement the interface named by the string, in
        ' the same way the connection form finds them.
        Dim adapters = SchemaAdapterServices.FindProviders(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataProviders"), "ISchemaFactory")
        ' Single fails if no provider, or more than one, reports that name.
        Return SchemaAdapterFactory.ObtainSchemaFactories(adapters).Single(Function(s) s.SupportedDatabaseTypeName = name)
    End Function

    ''' <summary>
    ''' This is used only by the fixture, to run setup and cleanup statements on a given connection.
    ''' </summary>
    Private Shared Function TypesFactory(name As String, connection As String) As IDatabaseTypesFactory
        Dim factory = Schema(name).ObtainDatabaseTypesFactory()
        factory.ConnectionString = connection
        Return factory
    End Function
End Class

''' <summary>The code generator's jobs, run through its own forms on the X display.</summary>
Public Class ProgramTests
    Implements IClassFixture(Of ProgramProfile)

    ''' <summary>
    ''' xUnit builds one ProgramProfile for all tests of this class and disposes it after the last
    ''' one, so the tests share its folders and tables.
    ''' </summary>
    Private ReadOnly m_Profile As ProgramProfile

    Public Sub New(profile As ProgramProfile)
        m_Profile = profile
    End Sub

    <Fact>
    Public Sub StartShowsTheVersionAndKeepsTheFolders()
        Dim form = ShowProgram()
        Assert.StartsWith("Symbiotic Code Generator : Version ", form.Text)
        ' The program adds a trailing backslash to the templates folder, and that folder must be
        ' the Config folder the profile seeded.
        Assert.Equal(m_Profile.Config & "\", Find(Of TextBox)(form, "tbTemplatesFolder").Text)
        ' Closing the form saves this value; the second form below reads it back.
        Find(Of TextBox)(form, "tbOutputFolder").Text = m_Profile.Home
        Close(form)

        Dim again = ShowProgram()
        Assert.Equal(m_Profile.Home, Find(Of TextBox)(again, "tbOutputFolder").Text)
        Close(again)
        ' Single asserts that exactly one user.config was written somewhere under the XDG data
        ' folder.
        Dim saved = Directory.GetFiles(Path.Combine(m_Profile.Home, "data"), "user.config", SearchOption.AllDirectories).Single()
        ' The saved file also holds the type mappings: the setting Int32_cs has the value int, and
        ' the lines are split by a line feed with a four-space indent.
        Assert.Contains("<setting name=""Int32_cs"" serializeAs=""String"">" & vbLf & "    <value>int</value>", File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub OpenDatabaseListsProvidersAndConnectionsAndDoneLoadsTheSchema()
        ' The dialog runs inside the click, so its contents are captured in these variables and
        ' checked only after the click returns.
        Dim providers As IEnumerable(Of String) = Nothing, connections As IEnumerable(Of String) = Nothing
        Dim form = ShowProgram()
        ' The handler is registered before the click, because PerformClick only returns once the
        ' connection dialog has closed.
        WhenShown("FormDatabaseConnection", Sub(dialog)
                                                providers = Find(Of ComboBox)(dialog, "cmbDatabaseType").Items.Cast(Of ISchemaFactory).Select(Function(s) s.SupportedDatabaseTypeName).ToList()
                                                connections = Find(Of ComboBox)(dialog, "cmbConnections").Items.Cast(Of String).ToList()
                                                Choose(dialog, "Sqlite", m_Profile.Sqlite)
                                                Find(Of Button)(dialog, "btnAnalize").PerformClick()
                                            End Sub)
        ToolButton(form, "tsbOpenDatabase").PerformClick()

        ' Sorting makes the check independent of the order in which the providers were discovered.
        Assert.Equal({"DB2/LUW", "Firebird", "MySql", "Oracle", "Sql Server", "Sqlite"}, providers.OrderBy(Function(p) p))
        ' The connections appear in the order they were written to DatabaseConnections.txt.
        Assert.Equal({m_Profile.Sqlite, TestSettings.MySql}, connections)
        Assert.Equal(m_Profile.Sqlite, Find(Of TextBox)(form, "tbConnection").Text)
        Assert.Equal("Processing Completed.", Find(Of StatusStrip)(form, "StatusStrip1").Items("status").Text)
        Dim tables = Find(Of DataGridView)(form, "dgTablesViews")
        ' Each row is bound to an ITableDefinition; the names are sorted because the grid's row
        ' order is not asserted.
        Assert.Equal({"program_customer", "program_order"}, tables.Rows.Cast(Of DataGridViewRow).Select(Function(r) Bound(Of ITableDefinition)(r).Name).OrderBy(Function(n) n))
        ' Making program_customer the current row fills the column grid with its columns, in
        ' creation order.
        SelectTable(form, "program_customer")
        Assert.Equal({"customer_id", "full_name", "credit", "created"},
                     Find(Of DataGridView)(form, "dgColumns").Rows.Cast(Of DataGridViewRow).Select(Function(r) Bound(Of IColumnDefinition)(r).ColumnName))
        Assert.Equal({"Default C# ICloneable", "Default VB ICloneable"}, Find(Of ComboBox)(form, "cmbInterfaces").Items.Cast(Of TemplateInfo).Select(Function(t) t.Name).OrderBy(Function(n) n))
        Assert.Equal(8, Find(Of ComboBox)(form, "cmbDefaultProprtyTemplate").Items.Count)

        ' The second attempt names a file in a folder that does not exist, so opening the SQLite
        ' database fails.
        Dim captions As New List(Of String)
        WhenShown("FormDatabaseConnection", Sub(dialog)
                                                Choose(dialog, "Sqlite", "Data Source=" & Path.Combine(m_Profile.Home, "missing", "x.db"))
                                                ' This Answer is registered from inside the dialog,
                                                ' so its timer is already running when the failing
                                                ' analyse click shows the message box.
                                                Answer(DialogResult.OK, captions)
                                                Find(Of Button)(dialog, "btnAnalize").PerformClick()
                                            End Sub)
        ToolButton(form, "tsbOpenDatabase").PerformClick()
        ' The failed attempt left the earlier schema loaded, so checking Include All reaches every
        ' row of the SQLite tables.
        Find(Of CheckBox)(form, "cbIncludeAll").Checked = True
        Assert.Equal({"Connection failed"}, captions)
        Assert.Equal(m_Profile.Sqlite, Find(Of TextBox)(form, "tbConnection").Text)
        Assert.All(tables.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.True(Bound(Of ITableDefinition)(r).Include))
        Close(form)
    End Sub

    <Fact>
    Public Sub TestConnectionReportsSuccessOrShowsTheDriversErrorInFormError()
        Dim success As String = Nothing, driverError As String = Nothing
        Dim form = ShowProgram()
        WhenShown("FormDatabaseConnection", Sub(dialog)
                                                Choose(dialog, "Sqlite", m_Profile.Sqlite)
                                                ' Each nested handler is registered just before the
                                                ' click that shows its form, because that click
                                                ' waits in the form's own loop until the handler
                                                ' closes it.
                                                WhenShown("MessageBoxForm", Sub(box)
                                                                                success = box.Text
                                                                                box.Close()
                                                                            End Sub)
                                                Find(Of Button)(dialog, "btnTestConnection").PerformClick()
                                                ' The two-second connect timeout keeps the failing
                                                ' SQL Server attempt short.
                                                Choose(dialog, "Sql Server", "Server=localhost;User ID=sa;Password=none;Connect Timeout=2")
                                                WhenShown("FormError", Sub(errorForm)
                                                                           driverError = Find(Of TextBox)(errorForm, "txtError").Text
                                                                           errorForm.Close()
                                                                       End Sub)
                                                Find(Of Button)(dialog, "btnTestConnection").PerformClick()
                                                Find(Of Button)(dialog, "btnCancel").PerformClick()
                                            End Sub)
        ToolButton(form, "tsbOpenDatabase").PerformClick()
        Close(form)

        Assert.Equal("Test connection", success)
        ' The error text starts with the exception's full type name, as Exception.ToString writes
        ' it.
        Assert.StartsWith("System.Data.SqlClient.SqlException", driverError)
    End Sub

    <Fact>
    Public Sub SettingsChooseTheLanguageAndInitialiseTemplatesTypesAndIncludes()
        Dim form = ShowProgram()
        form.LoadDatabaseSchema(ProgramProfile.Schema("Sqlite"), m_Profile.Config & "\", m_Profile.Sqlite)
        ' The second load replaces the first: SelectTable's Single would fail if both databases'
        ' program_customer rows were listed, and the four templates asserted below include the
        ' MySql relations.
        form.LoadDatabaseSchema(ProgramProfile.Schema("MySql"), m_Profile.Config & "\", TestSettings.MySql)
        Find(Of TabControl)(form, "TabControl2").SelectedTab = Find(Of TabPage)(form, "tpSettings")
        Find(Of RadioButton)(form, "rbVB").Checked = True
        ' Each init button asks for confirmation, so a fresh Yes answer is queued before each
        ' click; every Answer handles exactly one message box.
        Answer(DialogResult.Yes)
        Find(Of Button)(form, "btnInitDefaultCodeTemplates").PerformClick()
        Answer(DialogResult.Yes)
        Find(Of Button)(form, "btnInitDefaultPropertyTypes").PerformClick()
        Dim customer = SelectTable(form, "program_customer")
        Find(Of CheckBox)(form, "cbIncludeAll").Checked = True
        Find(Of CheckBox)(form, "cbIncludeAllColumns").Checked = False

        ' With VB chosen, the library imports become the VB Imports line, followed by a newline.
        Assert.Equal("Imports PribeNix.Symbiotic" & Environment.NewLine, Find(Of TextBox)(form, "tbLibImports").Text)
        Assert.Equal("Default VB Column", CType(Find(Of ComboBox)(form, "cmbDefaultProprtyTemplate").SelectedItem, TemplateInfo).Name)
        Assert.Equal("Default VB Class", customer.ObjectTemplate.Name)
        Assert.Equal({"Default VB Column", "Default VB Column", "Default VB Relation One To Many", "Default VB Relation One To One"}, customer.Columns.Select(Function(c) c.Template.Name).OrderBy(Function(n) n))
        ' The two plain columns map to integer and string, and both relation entries map to
        ' object.
        Assert.Equal({"integer", "string", "object", "object"}, customer.Columns.Select(Function(c) c.PropertyType))
        Assert.All(Find(Of DataGridView)(form, "dgTablesViews").Rows.Cast(Of DataGridViewRow), Sub(r) Assert.True(Bound(Of ITableDefinition)(r).Include))
        ' Unchecking Include All Columns clears Include on every column of the selected table,
        ' while the tables themselves stay included.
        Assert.All(customer.Columns, Sub(c) Assert.False(c.Include))
        ' This helper returns the item source of a combo column, so the checks can confirm that
        ' the templates now assigned are among the choices the grid offers.
        Dim combo = Function(grid As String, column As String) CType(CType(Find(Of DataGridView)(form, grid).Columns(column), DataGridViewComboBoxColumn).DataSource, IEnumerable(Of TemplateInfo))
        Assert.Contains(customer.ObjectTemplate, combo("dgTablesViews", "Class Template"))
        Assert.Contains(customer.Columns(0).Template, combo("dgColumns", "Property Template"))
        Dim columnGrid = Find(Of DataGridView)(form, "dgColumns")
        ' After a descending re-sort, each row's combo cell must still hold the very same template
        ' object as its bound column, which shows that the cells follow their rows.
        columnGrid.Sort(columnGrid.Columns("ColumnName"), System.ComponentModel.ListSortDirection.Descending)
        Assert.All(columnGrid.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Same(Bound(Of IColumnDefinition)(r).Template, r.Cells("Property Template").Value))
        Close(form)
    End Sub

    <Fact>
    Public Sub InterfacesAreAddedToAndRemovedFromTheSelectedTable()
        Dim form = ShowProgram()
        form.LoadDatabaseSchema(ProgramProfile.Schema("Sqlite"), m_Profile.Config & "\", m_Profile.Sqlite)
        Dim customer = SelectTable(form, "program_customer")
        Find(Of TabControl)(form, "TabControl1").SelectedTab = Find(Of TabPage)(form, "tpInterfaces")
        Dim interfaces = Find(Of ComboBox)(form, "cmbInterfaces")
        interfaces.SelectedItem = interfaces.Items.Cast(Of TemplateInfo).Single(Function(t) t.Name = "Default VB ICloneable")
        Find(Of Button)(form, "btnAdd").PerformClick()
        ' Adding the VB ICloneable template gives the table exactly one implemented template,
        ' whose NameCode is ICloneable.
        Assert.Equal("ICloneable", Assert.Single(customer.ImplementsTemplates).NameCode)
        Dim grid = Find(Of DataGridView)(form, "dgInterfaces")
        Assert.Equal(1, grid.Rows.Count)
        ' Remove acts on the selected row of the interfaces grid.
        grid.Rows(0).Selected = True
        Find(Of Button)(form, "btnRemove").PerformClick()
        Assert.Empty(customer.ImplementsTemplates)
        Close(form)
    End Sub

    <Fact>
    Public Sub DataTypeMappingShowsTheFortyMappingsAndSaveChangesKeepsEdits()
        Dim rows As Integer
        Dim form = ShowProgram()
        WhenShown("FormDatabaseTypeMapping", Sub(dialog)
                                                 Dim grid = Find(Of DataGridView)(dialog, "dgvDataTypeMappings")
                                                 rows = grid.Rows.Count
                                                 ' The Guid_vb row's DotNetType cell is made current,
                                                 ' so that BeginEdit opens an editor on that cell.
                                                 grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) Bound(Of DataTypeMapSetting)(r).DatabaseType = "Guid_vb").Cells("DotNetType")
                                                 grid.BeginEdit(True)
                                                 grid.EditingControl.Text = "System.Guid"
                                                 ' EndEdit commits the typed text to the bound
                                                 ' DataTypeMapSetting before the changes are saved.
                                                 grid.EndEdit()
                                                 ToolButton(dialog, "tsbSaveChanges").PerformClick()
                                             End Sub)
        ToolButton(form, "tsbDataTypeMapping").PerformClick()
        Close(form)

        Assert.Equal(40, rows)
        ' The value is read back through ObtainDataTypeMappings after the form has closed, which
        ' shows that the edit was stored and not just held by the grid.
        Assert.Equal("System.Guid", FormCodeConfigure.ObtainDataTypeMappings().Single(Function(m) m.DatabaseType = "Guid_vb").DotNetType)
    End Sub

    <Fact>
    Public Sub CreateCodeWritesAFilePerIncludedTableWithTheChosenOptions()
        Dim output = Directory.CreateDirectory(Path.Combine(m_Profile.Home, "cs")).FullName
        Dim form = ShowProgram()
        form.LoadDatabaseSchema(ProgramProfile.Schema("MySql"), m_Profile.Config & "\", TestSettings.MySql)
        Find(Of RadioButton)(form, "rbCS").Checked = True
        Find(Of TextBox)(form, "tbOutputFolder").Text = output
        Find(Of CheckBox)(form, "cbIncludeNamespace").Checked = True
        Find(Of TextBox)(form, "tbNamespace").Text = "Acme.Data"
        Find(Of CheckBox)(form, "cbMakeAllClassesInherit").Checked = True
        Find(Of TextBox)(form, "tbInheritClass").Text = "EntityBase"
        For Each name In {"cbMakeClassesPartial", "cbAddDebuggerDisplayAttributes", "cbAddDatabaseTypesFactory"}
            Find(Of CheckBox)(form, name).Checked = True
        Next
        For Each row As DataGridViewRow In Find(Of DataGridView)(form, "dgTablesViews").Rows
            ' Only tables whose names start with program_ are included, so rel_program_link
            ' produces no file.
            Bound(Of ITableDefinition)(row).Include = Bound(Of ITableDefinition)(row).Name.StartsWith("program_")
        Next
        ' The first click writes the files; for the second, Cancel is queued, which answers the
        ' first prompt and leaves the three files in place.
        ToolButton(form, "tsbCreateCode").PerformClick()
        Dim prompt As New List(Of String)
        Answer(DialogResult.Cancel, prompt)
        ToolButton(form, "tsbCreateCode").PerformClick()
        Close(form)

        ' Besides one file for each included table, the types factory option adds a factory file
        ' named after the provider.
        Assert.Equal({"DatabaseTypesFactoryMySql.cs", "ProgramCustomer.cs", "ProgramOrder.cs"}, Directory.GetFiles(output).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
        Dim customer = File.ReadAllText(Path.Combine(output, "ProgramCustomer.cs"))
        Assert.Contains("namespace Acme.Data {", customer)
        ' The class name comes from the table name: program_customer becomes ProgramCustomer, and
        ' EntityBase is the base class that was typed in.
        Assert.Contains(String.Join(Environment.NewLine, "[Serializable()]", "[DatabaseTable(""program_customer"")]", "[DebuggerDisplay(""program_customer:  CustomerId={CustomerId}"")]",
                                    "public partial class ProgramCustomer : EntityBase"), customer)
        ' The generated property is indented by four spaces, under its column attribute.
        Assert.Contains("[DatabaseColumnAttribute(""customer_id"", isPrimaryKey: true, isIdentityColumn: true)]" & Environment.NewLine & "    public int CustomerId", customer)
        Assert.Contains("[DatabaseRelationOneToOne(""program_customer"",", customer)
        ' Only one prompt is recorded, because the handler disposes its timer after the first
        ' message box.
        Assert.Equal({"Delete existing file?"}, prompt)
    End Sub

    <Fact>
    Public Sub CreateCodeNeedsAnOutputFolderAnIncludedTableAndALanguage()
        Dim captions As New List(Of String)
        Dim form = ShowProgram()
        form.LoadDatabaseSchema(ProgramProfile.Schema("Sqlite"), m_Profile.Config & "\", m_Profile.Sqlite)
        Dim output = Find(Of TextBox)(form, "tbOutputFolder")
        ' Each click below fixes one more precondition: the first fails on the missing folder, the
        ' second on having no included table, and the third only on having no language.
        output.Text = Path.Combine(m_Profile.Home, "missing")
        Answer(DialogResult.OK, captions)
        ToolButton(form, "tsbCreateCode").PerformClick()
        output.Text = m_Profile.Home
        Answer(DialogResult.OK, captions)
        ToolButton(form, "tsbCreateCode").PerformClick()
        Find(Of CheckBox)(form, "cbIncludeAll").Checked = True
        Answer(DialogResult.OK, captions)
        ToolButton(form, "tsbCreateCode").PerformClick()
        Close(form)

        Assert.Equal({"Code Generation", "Code Generation", "Language Selection"}, captions)
        ' None of the refused runs wrote a file.
        Assert.Empty(Directory.GetFiles(m_Profile.Home, "*.cs"))
    End Sub

    <Theory>
    <InlineData(Language.CSharp, False)>
    <InlineData(Language.VisualBasic, False)>
    <InlineData(Language.VisualBasic, True)>
    Public Sub DefaultTemplatesGiveCodeThatCompilesAgainstTheLibrary(language As Language, dontAddAttributes As Boolean)
        Dim schema = ProgramProfile.Schema("MySql")
        Dim database As New DatabaseDefinition()
        ' The form is only passed to Initialize; it is disposed once the class has been built.
        Dim form As New FormCodeConfigure()
        database.Initialize(schema, schema.ObtainDatabaseTypesFactory(), m_Profile.Config & "\", TestSettings.MySql, form)
        Dim prefix = If(language = Language.CSharp, "Default C#", "Default VB")
        Dim table = database.TablesAndViews.Single(Function(t) t.Name = "program_customer")
        ' The MySql foreign keys give program_customer one relation column of each type.
        Assert.Equal({"OneToMany", "OneToOne"}, table.Columns.Where(Function(c) c.RelationTable IsNot Nothing).Select(Function(c) c.RelationshipType.ToString()).OrderBy(Function(r) r))
        table.ImplementsTemplates.Add(database.InterfaceTemplates.Single(Function(t) t.Name = prefix & " ICloneable"))
        Dim settings As New BuildSettings With {
            .Language = language, .IncludeNamespace = True, .NamespaceName = "Acme.Data", .MakeClassesPartial = True,
            .MakeClassesSerializable = True, .AddDebuggerDisplayAttributes = True, .MakeNullableColumnsNullableTypes = True, .DontAddORMAttributes = dontAddAttributes,
            .LibraryImports = If(language = Language.CSharp, "using PribeNix.Symbiotic;", "Imports PribeNix.Symbiotic") & Environment.NewLine}
        ' SetProperties applies the settings to the database's tables before the class is built.
        database.SetProperties(settings)

        Dim code = New ClassBuilder().BuildClass(table, settings, database, FormCodeConfigure.ObtainDataTypeMappings())
        form.Dispose()

        ' The references are the core library, the library that defines DatabaseTableAttribute,
        ' and the Microsoft.VisualBasic runtime that VB code may call into.
        Dim references = {GetType(Object), GetType(DatabaseTableAttribute), GetType(Microsoft.VisualBasic.Constants)}.Select(Function(t) MetadataReference.CreateFromFile(t.Assembly.Location))
        Dim compilation As Compilation
        If language = Language.CSharp Then
            compilation = CSharp.CSharpCompilation.Create("Generated", {CSharp.CSharpSyntaxTree.ParseText(code)}, references, New CSharp.CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary))
        Else
            compilation = Microsoft.CodeAnalysis.VisualBasic.VisualBasicCompilation.Create("Generated", {Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(code)}, references,
                                                                                 New Microsoft.CodeAnalysis.VisualBasic.VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary))
        End If
        Using stream As New MemoryStream()
            ' Only errors fail the test; warnings are allowed, and the assembly is emitted into
            ' memory only.
            Assert.Empty(compilation.Emit(stream).Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error))
        End Using
    End Sub

    <Fact>
    Public Sub TemplateHeaderIsFoundBelowTheFirstLine()
        Dim folder = Directory.CreateDirectory(Path.Combine(m_Profile.Home, "templates")).FullName
        ' The first line is an ordinary comment, and the @Column header on the second line must
        ' still be recognised, which gives the template its name.
        File.WriteAllLines(Path.Combine(folder, "Column.txt"), {"' a property", "@Column:Second Line Column", "[PropertyName]"})
        Dim database As New DatabaseDefinition()
        Dim form As New FormCodeConfigure()
        ' The folder is passed with a trailing backslash, the same form the program uses for its
        ' templates folder.
        database.Initialize(ProgramProfile.Schema("Sqlite"), ProgramProfile.Schema("Sqlite").ObtainDatabaseTypesFactory(), folder & "\", m_Profile.Sqlite, form)
        form.Dispose()
        ' Single shows that the folder's one file produced exactly one property template.
        Assert.Equal("Second Line Column", Assert.Single(database.TemplatesProperties).Name)
    End Sub

    <Fact>
    Public Sub SortingPutsNothingFirstAndResetsTheViews()
        Dim list As New SortedBindingList(Of TemplateInfo)
        ' The middle item has no Name, which tests how Nothing is ordered.
        list.AddRange({New TemplateInfo With {.Name = "b"}, New TemplateInfo, New TemplateInfo With {.Name = "a"}})
        Dim changes As New List(Of System.ComponentModel.ListChangedType)
        AddHandler list.ListChanged, Sub(sender, e) changes.Add(e.ListChangedType)
        CType(list, System.ComponentModel.IBindingList).ApplySort(System.ComponentModel.TypeDescriptor.GetProperties(GetType(TemplateInfo))("Name"), System.ComponentModel.ListSortDirection.Ascending)
        Assert.Equal({Nothing, "a", "b"}, list.Select(Function(t) t.Name))
        ' Applying the sort raises a single Reset, rather than one change for each moved item.
        Assert.Equal(System.ComponentModel.ListChangedType.Reset, Assert.Single(changes))
    End Sub

    <Fact>
    Public Sub AboutAndTheFolderButtonsOpenTheirDialogs()
        Dim version As String = Nothing
        Dim form = ShowProgram()
        WhenShown("AboutBox", Sub(about)
                                  version = Find(Of Label)(about, "lblVersion").Text
                                  about.Close()
                              End Sub)
        ToolButton(form, "tsbAbout").PerformClick()

        Find(Of TabControl)(form, "TabControl2").SelectedTab = Find(Of TabPage)(form, "tpSettings")
        Dim picked As New List(Of String)
        ' Each pair is a folder button and the text box it fills in.
        For Each pair In {({"btnFolderDialog", "tbOutputFolder"}), ({"btnTemplatesFolderDialog", "tbTemplatesFolder"})}
            WhenShown("DialogForm", Sub(dialog)
                                        Dim tree = dialog.Controls.OfType(Of TreeView).Single()
                                        ' The node picked is the child of the tree's first root
                                        ' node whose text is Personal.
                                        tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Personal")
                                        dialog.AcceptButton.PerformClick()
                                    End Sub)
            Find(Of Button)(form, pair(0)).PerformClick()
            picked.Add(Find(Of TextBox)(form, pair(1)).Text)
        Next
        ' Close saves the folders, and the shared profile's tests expect the templates folder to
        ' be Config, so it is put back before closing.
        Find(Of TextBox)(form, "tbTemplatesFolder").Text = m_Profile.Config & "\"
        Close(form)

        Dim personal = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Assert.StartsWith("Version ", version)
        ' Both picks yield the path of the Personal special folder.
        Assert.Equal({personal, personal}, picked)
    End Sub

    Private Shared Function ShowProgram() As FormCodeConfigure
        ' Timers left by an earlier test whose form never appeared are disposed, so they cannot
        ' act on this test's forms.
        m_Waiting.ForEach(Sub(t) t.Dispose())
        m_Waiting.Clear()
        Dim form As New FormCodeConfigure()
        form.Show()
        ' DoEvents processes the messages from showing the form before any control is looked up.
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' The search covers all nested controls and keeps those of type T; Single fails if none,
        ' or more than one, has the name.
        Return parent.Controls.Find(name, True).OfType(Of T).Single()
    End Function

    Private Shared Function ToolButton(form As Form, name As String) As ToolStripItem
        ' Items are looked up by their Name on ToolStrip1.
        Return Find(Of ToolStrip)(form, "ToolStrip1").Items(name)
    End Function

    Private Shared Function Bound(Of T)(row As DataGridViewRow) As T
        ' CType throws if the row is bound to an object of another type.
        Return CType(row.DataBoundItem, T)
    End Function

    Private Shared Function SelectTable(form As Form, name As String) As ITableDefinition
        Dim grid = Find(Of DataGridView)(form, "dgTablesViews")
        Dim row = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) Bound(Of ITableDefinition)(r).Name = name)
        ' Making the row's Name cell current moves the grid's current row, which is what fills the
        ' column and interface grids for that table.
        grid.CurrentCell = row.Cells("Name")
        row.Selected = True
        Return Bound(Of ITableDefinition)(row)
    End Function

    Private Shared Sub Choose(dialog As Form, databaseType As String, connection As String)
        Dim types = Find(Of ComboBox)(dialog, "cmbDatabaseType")
        types.SelectedItem = types.Items.Cast(Of ISchemaFactory).Single(Function(s) s.SupportedDatabaseTypeName = databaseType)
        ' The connection is typed into the combo's text, so strings that are not in
        ' DatabaseConnections.txt can be used.
        Find(Of ComboBox)(dialog, "cmbConnections").Text = connection
    End Sub

    ''' <summary>Answers the next message box with the result, noting its caption.</summary>
    Private Shared Sub Answer(result As DialogResult, Optional captions As List(Of String) = Nothing)
        WhenShown("MessageBoxForm", Sub(box)
                                        captions?.Add(box.Text)
                                        ' Setting DialogResult on a form shown modally closes it,
                                        ' so the waiting call returns with this result.
                                        box.DialogResult = result
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Runs the action on the first visible form of that class once it shows, from the message loop of the
    ''' dialog that waits for it. An exception there would end the process, so it closes the form and is
    ''' thrown again by Close.
    ''' </summary>
    Private Shared Sub WhenShown(formClass As String, action As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, and only while some message loop is
        ' running, such as a modal dialog's loop or DoEvents.
        Dim timer As New Timer With {.Interval = 50}
        ' The timer is tracked so that ShowProgram can dispose it if its form never shows.
        m_Waiting.Add(timer)
        AddHandler timer.Tick, Sub()
                                   ' Forms are matched by their short type name, and only visible
                                   ' ones count, so a form that is still being created is skipped.
                                   Dim form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = formClass AndAlso f.Visible)
                                   If form Is Nothing Then Return
                                   ' The timer is disposed before the action runs, so a nested
                                   ' modal loop inside the action cannot fire this handler a
                                   ' second time.
                                   timer.Dispose()
                                   Try
                                       action(form)
                                   Catch ex As Exception
                                       ' Only the first failure is kept; later ones are dropped.
                                       m_Failure = If(m_Failure, ex)
                                       ' Closing the form lets the click waiting on it return, so
                                       ' the test reaches Close, which reports the failure.
                                       form.Close()
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' This is shared by every handler; Close reads it and resets it.
    ''' </summary>
    Private Shared m_Failure As Exception
    Private Shared ReadOnly m_Waiting As New List(Of Timer)

    ''' <summary>Closes the program's window, which saves its folders, and throws what failed in a dialog.</summary>
    Private Shared Sub Close(form As Form)
        form.Close()
        ' The failure is cleared before it is thrown, so the next test starts without it.
        Dim failure = m_Failure
        m_Failure = Nothing
        If failure IsNot Nothing Then Throw New InvalidOperationException("A dialog step failed.", failure)
    End Sub

End Class
