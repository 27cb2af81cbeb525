' Runs the code generator's main window, where the user connects to a database, marks which
' tables, views and columns to include, picks class, property and interface templates, sets build
' options, and writes one generated source file per included table. Opening a database goes
' through FormDatabaseConnection and LoadDatabaseSchema, which builds a DatabaseDefinition and
' binds the grids to it. The template combo columns are unbound, so picks are written straight to
' the model objects and UpdateGridCombos copies the model values back into the cells after sorts
' and bulk changes. The shared m_Initializing flag mutes the language and list handlers while a
' load is in progress. CreateCode takes a snapshot of the options, reads the type mappings from
' user settings and runs ClassBuilder once per included table.
Imports PribeNix.Symbiotic
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports PribeNix.SymbioticClassBuilder


Public Class FormCodeConfigure
    Implements IStatusFeedbackSupport


#Region "Form Methods"

    ''' <summary>
    ''' Only stores the reference; the grids and combos are not rebound here. LoadDatabaseSchema is
    ''' what binds a database to the UI.
    ''' </summary>
    Public Sub SetDatabase(ByVal database As DatabaseDefinition)
        m_Database = database
    End Sub

    Private Sub FormCodeConfigure_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = String.Format("Symbiotic Code Generator : Version {0}",
                          My.Application.Info.Version.ToString)

        ' Upgrading runs before the settings are read into the text boxes, so values carried over
        ' from an earlier install appear on the first start after an update.
        UpgradeMySettings()
        tbOutputFolder.Text = My.Settings.OutputFolder
        tbTemplatesFolder.Text = My.Settings.TemplateFolder

        ' the help file is expected to be in the Documentation folder inside of the
        ' application folder ( where the exe resides)
        m_HelpDocumentPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' BaseDirectory normally ends with a path separator, which is why the relative part is
        ' appended without one.
        m_HelpDocumentPath &= "Documentation\Symbiotic.SymbioticHelper.docx"


    End Sub

#End Region

#Region "Methods"
    Public Sub UpgradeMySettings()
        ' When the flag is set, Upgrade pulls the values saved by the previously installed
        ' version. The flag is cleared and saved so this runs once, not on every start.
        If My.Settings.MustUpgrade Then
            My.Settings.Upgrade()
            My.Settings.MustUpgrade = False
            If String.IsNullOrEmpty(My.Settings.TemplateFolder) Then
                ' An upgrade that leaves no template folder gets the roaming ApplicationData
                ' folder as the default.
                CheckTemplatesFolder()
            End If
            My.Settings.Save()
            DisplayChangeLog()
        End If
    End Sub

    Private Sub CheckTemplatesFolder()
        ' The returned path has no trailing separator, so one is appended to keep it in the same
        ' form as other folder values.
        Dim folderWithCustomTemplates = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        My.Settings.TemplateFolder = folderWithCustomTemplates & "\"
    End Sub

    Private Sub DisplayChangeLog()
        Dim releaseNotesPath As String = System.AppDomain.CurrentDomain.BaseDirectory
        releaseNotesPath &= "ReleaseNotes\ReleaseNotes.txt"
        ' Release notes open only for a network-deployed install, and only on its first run after
        ' install or update. Process.Start opens the text file with the program associated with
        ' its file type.
        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
            With System.Deployment.Application.ApplicationDeployment.CurrentDeployment
                If (.IsFirstRun) Then
                    System.Diagnostics.Process.Start(releaseNotesPath)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' WithEvents lets m_Tables_ListChanged re-sync the template cells whenever this list changes.
    ''' A new list is created on each schema load.
    ''' </summary>
    Private WithEvents m_Tables As SortedBindingList(Of ITableDefinition)


    Public Sub LoadDatabaseSchema(ByVal schemaFactory As ISchemaFactory,
                                  ByVal templatesPath As String, ByVal connectionString As String)

        ' create db
        Dim databaseTypesFactory As IDatabaseTypesFactory = schemaFactory.ObtainDatabaseTypesFactory()
        m_Database = New DatabaseDefinition()
        ' A new DatabaseDefinition replaces whatever SetDatabase stored, so only the schema
        ' factory, templates path and connection string carry over. The form is passed in as the
        ' last argument and implements IStatusFeedbackSupport.
        m_Database.Initialize(schemaFactory, databaseTypesFactory, templatesPath, connectionString,
                              Me)
        ' initialize UI
        InitializeTablesDatasource()
        ' m_Database is assigned before this binding, which matters because setting DataSource
        ' raises cmbDefaultProprtyTemplate_SelectedIndexChanged, and that handler writes to
        ' m_Database.
        cmbDefaultProprtyTemplate.DataSource = m_Database.TemplatesProperties

    End Sub


    ''' <summary>
    ''' Called during long work on the UI thread, such as the build loop, when the message loop is
    ''' not running. Invalidate followed by Refresh repaints the strip right away, so each status
    ''' message shows as it is set.
    ''' </summary>
    Public Sub UpdateStatus(ByVal value As String) Implements IStatusFeedbackSupport.UpdateStatus

        status.Text = value
        StatusStrip1.Invalidate()
        StatusStrip1.Refresh()

    End Sub

    Public Sub InitializeTablesDatasource()
        ' The flag inside AddPropertyTemplateColumn means the column is added to dgColumns only
        ' once, however many times a schema is loaded; its list is the loaded database's.
        AddPropertyTemplateColumn()

        ' The grid binds to this sorted copy of the list. CreateCode still walks
        ' m_Database.TablesAndViews, so files are written in the model's order, not in the grid's
        ' sort order.
        m_Tables = New SortedBindingList(Of ITableDefinition)
        m_Tables.AddRange(m_Database.TablesAndViews)
        dgTablesViews.DataSource = m_Tables

        ' this has to be called after setting the datasource
        AddObjectTemplateColumn()
        ' These lookups depend on the bound type exposing properties with these exact names. If a
        ' property is renamed, Columns(...) returns Nothing and the next member access throws.
        dgTablesViews.Columns("ObjectTemplate").Visible = False
        dgTablesViews.Columns("Columns").Visible = False
        dgTablesViews.Columns("Id").ReadOnly = True
        dgTablesViews.Columns("Id").Visible = False
        ' "Class Template" is the combo column from AddObjectTemplateColumn, not a bound property.
        ' It shows the template list of the database just loaded.
        dgTablesViews.Columns("Class Template").DisplayIndex = 4
        dgTablesViews.Columns("Name").ReadOnly = True
        dgTablesViews.Columns("Include").Width = 50

        dgTablesViews.Columns("Include").DisplayIndex = 0
        dgTablesViews.Columns("ImplementsTemplates").Visible = False
        dgTablesViews.Columns("Relations").Visible = False
        cmbInterfaces.DataSource = m_Database.InterfaceTemplates
        cmbInterfaces.DisplayMember = "Name"


    End Sub
    ''' <summary>
    ''' The flag lives on the form rather than the database, so the combo column is created only
    ''' once even when several schemas are loaded.
    ''' </summary>
    Private m_ObjectTemplateColumnAdded As Boolean = False
    Private Sub AddObjectTemplateColumn()
        If Not m_ObjectTemplateColumnAdded Then
            Dim combo As New DataGridViewComboBoxColumn()
            combo.Name = "Class Template"
            ' With no ValueMember set, each cell's value is the TemplateInfo object itself and
            ' "Name" is only the text shown. UpdateTableGridCombos therefore assigns model objects
            ' directly to the cells.
            combo.DisplayMember = "Name"
            combo.Width = 150
            dgTablesViews.Columns.Add(combo)


            m_ObjectTemplateColumnAdded = True

        End If
        ' Each load lists the new database's templates, so cells and picks use its objects.
        CType(dgTablesViews.Columns("Class Template"), DataGridViewComboBoxColumn).DataSource = m_Database.ClassTemplates
    End Sub

    ''' <summary>
    ''' DataGridView raises DataError when, for example, a combo cell's value is not among the
    ''' combo's items. That can happen briefly while a new database's templates are being rebound.
    ''' </summary>
    Private Sub dgTablesViews_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgTablesViews.DataError
        ' Prevent the exception from being displayed.
        e.ThrowException = False

    End Sub

    Private Sub dgTablesViews_EditingControlShowing(ByVal sender _
    As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgTablesViews.EditingControlShowing

        'Stop any previously registred handler
        Dim cb = TryCast(e.Control, ComboBox)

        ' The grid reuses one editing ComboBox for all combo cells. Removing the handler first
        ' keeps exactly one subscription, and RemoveHandler does nothing when the handler was not
        ' attached.
        If cb IsNot Nothing Then

            RemoveHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged

            'Register new handler
            AddHandler cb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged

        End If
    End Sub

    ''' <summary>
    ''' Because the combo column is unbound, the choice reaches the model only through this handler.
    ''' It is written to the table in the first selected row. A combo with no selection sets
    ''' ObjectTemplate to Nothing.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim comboBox As ComboBox = CType(sender, ComboBox)
        Dim template As TemplateInfo = CType(comboBox.SelectedItem, TemplateInfo)
        Dim table As ITableDefinition = ObtainSelectedTable()
        If table IsNot Nothing Then
            table.ObjectTemplate = template
        End If

    End Sub

    ''' <summary>
    ''' Works the same way as m_ObjectTemplateColumnAdded, but for the combo column in dgColumns.
    ''' </summary>
    Private m_AddPropertyTemplateColumnAdded As Boolean = False
    Private Sub AddPropertyTemplateColumn()
        If Not m_AddPropertyTemplateColumnAdded Then
            Dim combo As New DataGridViewComboBoxColumn()
            combo.Name = "Property Template"
            combo.DisplayMember = "Name"
            combo.Width = 150
            ' The column is added to dgColumns before anything is bound, and it keeps its place
            ' when dgTablesViews_SelectionChanged rebinds the column list for each table.
            dgColumns.Columns.Add(combo)
            m_AddPropertyTemplateColumnAdded = True
        End If
        CType(dgColumns.Columns("Property Template"), DataGridViewComboBoxColumn).DataSource = m_Database.TemplatesProperties
    End Sub


    ''' <summary>
    ''' Sorting resets the bound rows, so the unbound template cells are read again from the model.
    ''' </summary>
    Private Sub Grids_Sorted(sender As Object, e As EventArgs) Handles dgTablesViews.Sorted, dgColumns.Sorted
        UpdateGridCombos()
    End Sub

    Private Sub dgColumns_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgColumns.DataError
        ' Prevent the exception from being displayed.
        e.ThrowException = False
    End Sub


    ''' <summary>
    ''' Follows the same remove-then-add pattern as the tables grid, so the shared editing combo
    ''' raises ComboBoxProps_SelectedIndexChanged only once per change.
    ''' </summary>
    Private Sub dgColumns_EditingControlShowing(ByVal sender _
        As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) _
        Handles dgColumns.EditingControlShowing

        'Stop any previously registred handler
        Dim cb = TryCast(e.Control, ComboBox)
        
        If cb IsNot Nothing Then

            RemoveHandler cb.SelectedIndexChanged, AddressOf ComboBoxProps_SelectedIndexChanged

            'Register new handler
            AddHandler cb.SelectedIndexChanged, AddressOf ComboBoxProps_SelectedIndexChanged

        End If
    End Sub

    ''' <summary>
    ''' Writes the picked property template to the first selected column row. A column with a
    ''' RelationTable only takes RelationProperty, RelationPropertyAdd or RelationPropertyRemove
    ''' templates; for such a column, an empty selection leaves the existing template unchanged. A
    ''' column without a relation accepts any template, including Nothing.
    ''' </summary>
    Private Sub ComboBoxProps_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim comboBox As ComboBox = CType(sender, ComboBox)
        Dim template As TemplateInfo = CType(comboBox.SelectedItem, TemplateInfo)
        Dim column As IColumnDefinition = ObtainSelectedColumn()
        If column IsNot Nothing Then
            If Not column.RelationTable Is Nothing Then
                ' This is a relationship column so the
                ' template needs to be a relation property template.  
                If template Is Nothing Then
                    Exit Sub
                End If
                If template.TemplateType <> TemplateType.RelationProperty And template.TemplateType <> TemplateType.RelationPropertyAdd And template.TemplateType <> TemplateType.RelationPropertyRemove Then
                    MessageBox.Show("Template must be a relation property template.", "Invalid Template")
                    ' Rejecting the pick puts the combo back on the column's current template,
                    ' then re-copies every template cell from the model so no row shows the
                    ' rejected value.
                    comboBox.SelectedItem = column.Template
                    UpdateColumnGridCombos()
                    dgColumns.Refresh()
                    comboBox.Refresh()
                    Exit Sub
                End If
            End If

            column.Template = template

        End If

    End Sub


    ''' <summary>
    ''' SelectedRows(0) is the first entry in the selection collection. With several rows selected,
    ''' that is not necessarily the row under the cursor. The cast throws if the bound item is not
    ''' an ITableDefinition.
    ''' </summary>
    Private Function ObtainSelectedTable() As ITableDefinition
        If dgTablesViews.SelectedRows.Count = 0 Then
            Return Nothing
        End If

        Return CType(dgTablesViews.SelectedRows(0).DataBoundItem, ITableDefinition)

    End Function

    ''' <summary>
    ''' Same approach as ObtainSelectedTable, applied to the column grid of the selected table.
    ''' </summary>
    Private Function ObtainSelectedColumn() As IColumnDefinition
        If dgColumns.SelectedRows.Count = 0 Then
            Return Nothing
        End If

        Return CType(dgColumns.SelectedRows(0).DataBoundItem, IColumnDefinition)
    End Function

    ''' <summary>
    ''' Reads the selected row of the grid bound to the table's ImplementsTemplates list.
    ''' btnRemove_Click relies on it returning Nothing when no row is selected.
    ''' </summary>
    Private Function ObtainSelectedInterface() As TemplateInfo
        If dgInterfaces.SelectedRows.Count = 0 Then
            Return Nothing
        End If

        Return CType(dgInterfaces.SelectedRows(0).DataBoundItem, TemplateInfo)
    End Function


    ''' <summary>
    ''' Counts over the model list, so the result does not depend on grid sorting.
    ''' tsbCreateCode_Click uses a count of zero to refuse to generate anything.
    ''' </summary>
    Private Function DetermineIncludedTablesCount() As Integer
        Dim count As Integer

        For index = 0 To m_Database.TablesAndViews.Count - 1
            If m_Database.TablesAndViews(index).Include = True Then
                count += 1
            End If
        Next
        Return count
    End Function

    Private Sub CreateCode()
        ' The settings are a snapshot of the form controls taken now. A folder picked in the
        ' dialog below updates the text box, but not this snapshot.
        Dim settings As BuildSettings = ObtainCurrentSettings()
        If settings.OutputFolder Is Nothing Then
            ShowFolderDialog()
        End If
        If settings.OutputFolder Is Nothing Then
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' The factory file for the chosen language and database type is copied from the
        ' DatabaseTypesFactories folder next to the exe. If the target already exists, Yes
        ' replaces it, No keeps the existing file and carries on, and Cancel stops the whole run
        ' before any class is built.
        If settings.AddDatabaseTypesFactory Then
            Dim origFactoryFilePath = System.AppDomain.CurrentDomain.BaseDirectory & "DatabaseTypesFactories\" & ObtainDatabaseFactoryFileName(settings.Language, m_Database.SchemaFactory.DatabaseType)
            Dim copiedFactoryFilePath = settings.OutputFolder & "\" & ObtainDatabaseFactoryFileName(settings.Language, m_Database.SchemaFactory.DatabaseType)
            If IO.File.Exists(copiedFactoryFilePath) Then
                Dim result As DialogResult = MessageBox.Show(copiedFactoryFilePath & vbNewLine & vbNewLine & "File already exists.", "Delete existing file?", MessageBoxButtons.YesNoCancel)
                If result = DialogResult.Cancel Then
                    ' stop the code generation process
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Else
                    If result = DialogResult.Yes Then
                        ' must stop anthying using the file
                        System.IO.File.Delete(copiedFactoryFilePath)
                        System.IO.File.Copy(origFactoryFilePath, copiedFactoryFilePath)
                    End If
                End If
            ElseIf IO.File.Exists(origFactoryFilePath) Then
                System.IO.File.Copy(origFactoryFilePath, copiedFactoryFilePath)
            End If

        End If
        ' Both C# and VB mappings, 40 entries in all, are read once and handed to every BuildClass
        ' call.
        Dim dataTypeSettings As IList(Of DataTypeMapSetting) = ObtainDataTypeMappings()

        Dim classBuilder As New ClassBuilder()
        Dim outFileContent As String
        Dim outFilePath As String

        Try

            For index = 0 To m_Database.TablesAndViews.Count - 1
                Dim table As ITableDefinition = m_Database.TablesAndViews.Item(index)
                If table.Include = True Then
                    UpdateStatus("Building class: " & table.ObjectName)
                    outFileContent = classBuilder.BuildClass(table, settings, m_Database, dataTypeSettings)
                    outFilePath = Nothing
                    ' The file name is the table's ObjectName plus an extension for the language.
                    ' For example, ObjectName "Customer" with C# selected and output folder "Gen"
                    ' gives "Gen\Customer.cs".
                    If settings.Language = Language.CSharp Then
                        outFilePath = settings.OutputFolder & "\" & table.ObjectName & ".cs"
                    End If
                    If settings.Language = Language.VisualBasic Then
                        outFilePath = settings.OutputFolder & "\" & table.ObjectName & ".vb"
                    End If
                    ' Check for existing file, and delete it.
                    If IO.File.Exists(outFilePath) Then
                        ' For an existing file, Yes deletes it and writes the new content, No
                        ' shows a skip message and moves on to the next table, and Cancel ends the
                        ' run. Files already written in this run stay on disk.
                        Dim result As DialogResult = MessageBox.Show(outFilePath & vbNewLine & vbNewLine & "File already exists.", "Delete existing file?", MessageBoxButtons.YesNoCancel)
                        If result = DialogResult.Cancel Then
                            ' stop the code generation process
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        Else
                            If result = DialogResult.Yes Then
                                ' must stop anthying using the file
                                System.IO.File.Delete(outFilePath)
                            End If
                            If result = DialogResult.No Then
                                ' user has chosen to skip file
                                MessageBox.Show("Skipping item: " & vbNewLine & table.ObjectName, "Skipping Item")
                                Continue For
                            End If
                        End If

                    End If
                    ' StreamWriter creates the file, or overwrites it, and writes UTF-8 text
                    ' without a byte order mark.
                    Using sw As IO.StreamWriter = New IO.StreamWriter(outFilePath)
                        sw.Write(outFileContent)
                    End Using

                End If
            Next
            UpdateStatus("Code creation completed.")
        Catch ex As UnauthorizedAccessException
            MessageBox.Show("Please specify an authorized output path! Current is not a authorized path.", "Create Code")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Maps a database type and language to the file name shipped in DatabaseTypesFactories. For
    ''' example, MySql with VisualBasic gives "DatabaseTypesFactoryMySql.vb".
    ''' </summary>
    Private Shared Function ObtainDatabaseFactoryFileName(ByVal language As Language, ByVal db As DatabaseType) As String
        Select Case db
            Case DatabaseType.MySql
                Select Case language
                    Case Language.CSharp
                        Return "DatabaseTypesFactoryMySql.cs"
                    Case Language.VisualBasic
                        Return "DatabaseTypesFactoryMySql.vb"
                End Select
            Case DatabaseType.Oracle
                Select Case language
                    Case Language.CSharp
                        Return "DatabaseTypesFactoryOracle.cs"
                    Case Language.VisualBasic
                        Return "DatabaseTypesFactoryOracle.vb"
                End Select
            Case DatabaseType.Sqlite
                Select Case language
                    Case Language.CSharp
                        Return "DatabaseTypesFactorySqlite.cs"
                    Case Language.VisualBasic
                        Return "DatabaseTypesFactorySqlite.vb"
                End Select
            Case DatabaseType.MSSqlServer
                Select Case language
                    Case Language.CSharp
                        Return "DatabaseTypesFactorySqlServer.cs"
                    Case Language.VisualBasic
                        Return "DatabaseTypesFactorySqlServer.vb"
                End Select
            Case DatabaseType.PostgreSql
                Select Case language
                    Case Language.CSharp
                        Return "DatabaseTypesFactoryPostgreSql.cs"
                    Case Language.VisualBasic
                        Return "DatabaseTypesFactoryPostgreSql.vb"
                End Select
        End Select
        ' Any combination not matched above falls through to this name.
        Return "DatabaseTypesFactoryPostgreSql.cs"

    End Function

    ''' <summary>
    ''' Both template columns are unbound and lose their cell values whenever rows are rebuilt, so
    ''' this copies each row's template from its model object back into its cell.
    ''' </summary>
    Private Sub UpdateGridCombos()
        UpdateTableGridCombos()
        UpdateColumnGridCombos()
    End Sub

    Private Sub UpdateTableGridCombos()
        For Each row As DataGridViewRow In dgTablesViews.Rows
            Dim table As ITableDefinition = CType(row.DataBoundItem, ITableDefinition)
            ' The value assigned is a TemplateInfo from the model. If it is not among the combo's
            ' current items, dgTablesViews_DataError suppresses the resulting error.
            row.Cells("Class Template").Value = table.ObjectTemplate
        Next
    End Sub


    Private Sub UpdateColumnGridCombos()
        For Each row As DataGridViewRow In dgColumns.Rows
            Dim column As IColumnDefinition = CType(row.DataBoundItem, IColumnDefinition)
            row.Cells("Property Template").Value = column.Template
        Next
    End Sub

    ''' <summary>
    ''' When neither language radio button is checked, Language keeps whatever default BuildSettings
    ''' gives it. tsbCreateCode_Click refuses to build in that case, but the template-initialisation
    ''' buttons also call this method.
    ''' </summary>
    Private Function ObtainCurrentSettings() As BuildSettings
        Dim settings As New BuildSettings

        If rbVB.Checked Then
            settings.Language = Language.VisualBasic
        End If
        If rbCS.Checked Then
            settings.Language = Language.CSharp
        End If
        settings.OutputFolder = tbOutputFolder.Text
        settings.IncludeNamespace = cbIncludeNamespace.Checked
        settings.NamespaceName = tbNamespace.Text
        settings.InheritsClass = cbMakeAllClassesInherit.Checked
        settings.InheritedClassName = tbInheritClass.Text
        settings.AddDebuggerDisplayAttributes = cbAddDebuggerDisplayAttributes.Checked

        settings.AddDatabaseTypesFactory = cbAddDatabaseTypesFactory.Checked
        settings.LibraryImports = tbLibImports.Text
        settings.MakeClassesPartial = cbMakeClassesPartial.Checked
        settings.MakeClassesSerializable = cbMakeSerializable.Checked
        settings.MakeNullableColumnsNullableTypes = cbMakeNullableColumnsNullableTypes.Checked
        settings.DontAddORMAttributes = cbDontAddAttributes.Checked
        Return settings
    End Function

    ''' <summary>
    ''' Any result other than Cancel copies the chosen path into tbOutputFolder. That text box is
    ''' saved to settings on closing and read by ObtainCurrentSettings.
    ''' </summary>
    Private Sub ShowFolderDialog()
        Dim dialog As New CommonOpenFileDialog
        dialog.IsFolderPicker = True
        dialog.Title = "Select the destination for generated code"
        Dim result = dialog.ShowDialog()
        If result = CommonFileDialogResult.Cancel Then Exit Sub
        tbOutputFolder.Text = dialog.FileName
    End Sub

    ''' <summary>
    ''' Sets only the text box. The new folder is used as the templates path the next time a
    ''' database is opened, after it has been saved to settings on closing.
    ''' </summary>
    Private Sub ShowTemplateFolderDialog()
        Dim dialog As New CommonOpenFileDialog
        dialog.IsFolderPicker = True
        dialog.Title = "Select the destination for the template files"
        Dim result = dialog.ShowDialog()
        If result = CommonFileDialogResult.Cancel Then Exit Sub
        tbTemplatesFolder.Text = dialog.FileName
    End Sub

#End Region

#Region "Event Handlers"


    Private m_Database As DatabaseDefinition
    Private m_Initializing As Boolean
    ''' <summary>
    ''' m_Initializing is set first so that unchecking the language buttons and filling m_Tables do
    ''' not run their handlers partway through the load. previousDatabase is kept so a failed
    ''' connection can restore the database the grids still show.
    ''' </summary>
    Private Sub tsbOpenDatabase_Click(sender As Object, e As EventArgs) Handles tsbOpenDatabase.Click
        m_Initializing = True
        Dim previousDatabase As DatabaseDefinition = m_Database
        Dim connectionForm As New FormDatabaseConnection()
        connectionForm.ShowDialog()
        If connectionForm.DialogResult = DialogResult.Cancel Then
            m_Initializing = False
            Exit Sub
        End If
        If connectionForm.DialogResult = DialogResult.OK Then
            ' If the dialog closes with a result other than OK or Cancel, m_Database stays as it
            ' was and the block below reloads it with the new schema choice.
            Me.SetDatabase(connectionForm.Database)
        End If
        If m_Database IsNot Nothing Then
            Me.Cursor = Cursors.WaitCursor
            Me.tbConnection.Text = m_Database.ConnectionString
            ' Both language buttons are cleared, so the user has to pick a language again for the
            ' new database. This re-enables the template defaults and sets the import lines
            ' afresh.
            Me.rbCS.Checked = False
            Me.rbVB.Checked = False

            Try

                ' open connection
                If Not connectionForm.SelectedSchema Is Nothing Then
                    Dim factory As IDatabaseTypesFactory = connectionForm.SelectedSchema.ObtainDatabaseTypesFactory()
                    factory.ConnectionString = m_Database.ConnectionString
                    ' If creating the connection fails, the Catch below reports it and
                    ' LoadDatabaseSchema is skipped, so the previous grids and database stay.
                    Dim conn As IDbConnection = factory.CreateConnection
                    ' The connection is opened and closed only to test it before the schema is
                    ' read.
                    conn.Close()

                    Me.LoadDatabaseSchema(connectionForm.SelectedSchema, My.Settings.TemplateFolder,
                                          m_Database.ConnectionString)
                End If
            Catch ex As Exception
                ' The grids still show the previous database, so it stays the one in use.
                Me.SetDatabase(previousDatabase)
                Me.tbConnection.Text = If(previousDatabase Is Nothing, String.Empty, previousDatabase.ConnectionString)
                MessageBox.Show(ex.ToString(), "Connection failed")
            Finally
                Me.Cursor = Cursors.Default
                m_Initializing = False
            End Try
        End If
        m_Initializing = False
    End Sub

    Private Sub tsbCreateCode_Click(sender As Object, e As EventArgs) Handles tsbCreateCode.Click

        ' Checks run in order: the output folder must exist, at least one table must be included,
        ' and a language must be selected. The first check that fails shows a message and nothing
        ' is generated.
        If Not IO.Directory.Exists(tbOutputFolder.Text) Then
            MessageBox.Show("Output folder not found.", "Code Generation", MessageBoxButtons.OK)
            Return
        End If

        If DetermineIncludedTablesCount() = 0 Then
            MessageBox.Show("No tables have be included for code generation. See Include column on tables tab.", "Code Generation", MessageBoxButtons.OK)
            Exit Sub
        End If

        If rbVB.Checked = False AndAlso rbCS.Checked = False Then
            MessageBox.Show("You must select a languange first. See the setting tab.", "Language Selection", MessageBoxButtons.OK)
            Exit Sub
        End If
        CreateCode()

        ' After generation, the unbound template cells are filled again from the model objects.
        UpdateGridCombos()
        dgColumns.Refresh()

    End Sub

    Private Sub tsbAbout_Click(sender As Object, e As EventArgs) Handles tsbAbout.Click
        Dim about As New AboutBox()
        about.ShowDialog()

    End Sub

    Private Sub dgTablesViews_SelectionChanged(sender As Object, e As EventArgs) Handles dgTablesViews.SelectionChanged
        Dim table As ITableDefinition = ObtainSelectedTable()
        If table IsNot Nothing Then
            ' A new sorted list is built on every selection change, so sorting the columns grid
            ' never reorders table.Columns itself.
            Dim dataSource As New SortedBindingList(Of IColumnDefinition)
            dataSource.AddRange(table.Columns)
            dgColumns.DataSource = dataSource
            ' The bound-column setup runs only when the table has columns. With no rows, the named
            ' lookups are skipped.
            If table.Columns.Count > 0 Then
                dgColumns.Columns("ColumnName").ReadOnly = True
                dgColumns.Columns("ColumnName").Width = 75
                dgColumns.Columns("PropertyName").Width = 85
                dgColumns.Columns("ColumnId").Visible = False
                dgColumns.Columns("DataType").Visible = False
                dgColumns.Columns("IsIdentityColumn").Width = 50
                dgColumns.Columns("IsPrimaryKey").Width = 50
                dgColumns.Columns("Include").Width = 50
                dgColumns.Columns("EncryptField").Width = 75
                dgColumns.Columns("IsHashedField").Width = 75


                dgColumns.Columns("Include").DisplayIndex = 0
                dgColumns.Columns("Template").Visible = False
                dgColumns.Columns("RelationshipType").Visible = False
                dgColumns.Columns("RelationTable").Visible = False
                dgColumns.Columns("Property Template").DisplayIndex = 6
                dgColumns.Columns("Property Template").Width = 175

                dgColumns.Columns("IsNullable").Width = 50
                dgColumns.Columns("IsNullable").ReadOnly = False
                UpdateColumnGridCombos()
            End If
            ' Clearing DataSource before rebinding makes the grid rebuild its rows even when the
            ' new list has the same type as the previous one.
            dgInterfaces.DataSource = Nothing
            dgInterfaces.Refresh()
            dgInterfaces.DataSource = table.ImplementsTemplates

            If table.ImplementsTemplates.Count > 0 Then
                dgInterfaces.Columns("TemplateType").Visible = False
                dgInterfaces.Columns("TemplateType").ReadOnly = True
                dgInterfaces.Columns("Name").ReadOnly = True
                dgInterfaces.Columns("FileName").ReadOnly = True
            End If


        End If

    End Sub

    Private Sub cbIncludeAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbIncludeAll.CheckedChanged
        If Not m_Database Is Nothing Then
            ' The model is changed in bulk, and Refresh repaints the grid so the new Include
            ' values appear.
            m_Database.IncludeAllTables(cbIncludeAll.Checked)
            dgTablesViews.Refresh()
        End If
    End Sub

    Private Sub cbIncludeAllColumns_CheckedChanged(sender As Object, e As EventArgs) Handles cbIncludeAllColumns.CheckedChanged
        Dim table As ITableDefinition = ObtainSelectedTable()
        If Not table Is Nothing Then
            ' Applies only to the selected table's columns. With no table selected, the checkbox
            ' change has no effect.
            m_Database.IncludeAllColumns(cbIncludeAllColumns.Checked, table)
            dgColumns.Refresh()
        End If

    End Sub

    Private Sub cbIncludeNamespace_CheckedChanged(sender As Object, e As EventArgs) Handles cbIncludeNamespace.CheckedChanged
        tbNamespace.Enabled = cbIncludeNamespace.Checked
    End Sub

    Private Sub cbMakeAllClassesInherit_CheckedChanged(sender As Object, e As EventArgs) Handles cbMakeAllClassesInherit.CheckedChanged
        tbInheritClass.Enabled = cbMakeAllClassesInherit.Checked
    End Sub

    Private Sub btnFolderDialog_Click(sender As Object, e As EventArgs) Handles btnFolderDialog.Click
        ShowFolderDialog()

    End Sub

    ''' <summary>
    ''' Contains prevents the same template from being added twice. It compares by the equality
    ''' TemplateInfo defines. The columns are set up on every add because the first item added to an
    ''' empty list is what creates them.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If Not cmbInterfaces.SelectedItem Is Nothing Then
            Dim table As ITableDefinition = ObtainSelectedTable()
            If table IsNot Nothing Then
                Dim infTemplate As TemplateInfo = CType(cmbInterfaces.SelectedItem, TemplateInfo)
                If Not table.ImplementsTemplates.Contains(infTemplate) Then
                    table.ImplementsTemplates.Add(infTemplate)
                    dgInterfaces.DataSource = table.ImplementsTemplates
                    dgInterfaces.Columns("TemplateType").Visible = False
                    dgInterfaces.Columns("TemplateType").ReadOnly = True
                    dgInterfaces.Columns("Name").ReadOnly = True
                    dgInterfaces.Columns("FileName").ReadOnly = True
                    ' The item was added directly to the list, so refreshing the CurrencyManager
                    ' makes the grid read the list again and show the new row.
                    CType(Me.BindingContext(dgInterfaces.DataSource), CurrencyManager).Refresh()

                End If

            End If
        End If

    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim inf As TemplateInfo = ObtainSelectedInterface()
        If inf IsNot Nothing Then
            Dim table As ITableDefinition = ObtainSelectedTable()
            If Not table Is Nothing Then
                table.ImplementsTemplates.Remove(inf)
                ' Setting DataSource to Nothing and binding again drops the removed item's row.
                ' The CurrencyManager refresh then syncs the grid's position with the shorter
                ' list.
                dgInterfaces.DataSource = Nothing
                dgInterfaces.DataSource = table.ImplementsTemplates
                CType(Me.BindingContext(dgInterfaces.DataSource), CurrencyManager).Refresh()
            End If
        Else
            MessageBox.Show("You must select an item to remove", "Remove Interface")
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking. With no database loaded, the button is
    ''' unchecked again with m_Initializing raised, so the event that this unchecking raises returns
    ''' at the first line.
    ''' </summary>
    Private Sub rbVB_CheckedChanged(sender As Object, e As EventArgs) Handles rbVB.CheckedChanged
        If m_Initializing Then Exit Sub
        If m_Database Is Nothing Then
            MessageBox.Show("Please connect to a database first.", "Language Selection")
            m_Initializing = True
            Me.rbVB.Checked = False
            m_Initializing = False
        Else
            CheckEnableButtons()
            Me.cmbDefaultProprtyTemplate.SelectedItem = m_Database.ObtainDefaultTemplateProperty(Language.VisualBasic)

            ' The import box is replaced with the library import line in both branches, whatever
            ' text it held before.
            If tbLibImports.TextLength = 0 Then
                tbLibImports.Text = "Imports PribeNix.Symbiotic" & Environment.NewLine
            Else
                tbLibImports.Text = "Imports PribeNix.Symbiotic" & Environment.NewLine
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors rbVB_CheckedChanged for C#: it picks the C# default property template and the C#
    ''' using line.
    ''' </summary>
    Private Sub rbCS_CheckedChanged(sender As Object, e As EventArgs) Handles rbCS.CheckedChanged
        If m_Initializing Then Exit Sub

        If m_Database Is Nothing Then
            MessageBox.Show("Please connect to a database first.", "Language Selection")
            m_Initializing = True
            Me.rbCS.Checked = False
            m_Initializing = False
        Else
            CheckEnableButtons()
            Me.cmbDefaultProprtyTemplate.SelectedItem = m_Database.ObtainDefaultTemplateProperty(Language.CSharp)
            If tbLibImports.TextLength = 0 Then
                tbLibImports.Text = "using PribeNix.Symbiotic;" & Environment.NewLine
            Else
                tbLibImports.Text = "using PribeNix.Symbiotic;" & Environment.NewLine
            End If
        End If

    End Sub

    ''' <summary>
    ''' Re-syncs the Class Template cells whenever the bound table list changes, for example after
    ''' sorting. It is skipped during a schema load, while m_Initializing is set.
    ''' </summary>
    Private Sub m_Tables_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles m_Tables.ListChanged
        If m_Initializing Then Exit Sub

        UpdateTableGridCombos()
        dgTablesViews.Refresh()
    End Sub

    ''' <summary>
    ''' Persists the folder text boxes together with any type mappings saved earlier to My.Settings,
    ''' because this is where Save is called.
    ''' </summary>
    Private Sub FormCodeConfigure_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        My.Settings.OutputFolder = tbOutputFolder.Text
        My.Settings.TemplateFolder = tbTemplatesFolder.Text
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Either language enables the two template-initialisation buttons. Create Code is enabled only
    ''' when the database reports itself valid, and this method never disables it.
    ''' </summary>
    Private Sub CheckEnableButtons()
        If rbCS.Checked = True Or rbVB.Checked = True Then
            btnInitDefaultCodeTemplates.Enabled = True
            btnInitDefaultPropertyTypes.Enabled = True
            If m_Database.IsValid Then
                tsbCreateCode.Enabled = True
            End If
        Else
            btnInitDefaultCodeTemplates.Enabled = False
            btnInitDefaultPropertyTypes.Enabled = False
        End If
    End Sub

    Private Sub btnInitDefaultCodeTemplates_Click(sender As Object, e As EventArgs) Handles btnInitDefaultCodeTemplates.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure? This will change any existing templates.", "Intialize Default Templates", MessageBoxButtons.YesNo)
        If result = Windows.Forms.DialogResult.Yes Then
            ' The default templates are chosen from the current settings, mainly the selected
            ' language. The template cells are refreshed afterwards because their model values
            ' have changed.
            Dim settings As BuildSettings = ObtainCurrentSettings()
            m_Database.SetDefaultTemplates(settings)
            UpdateGridCombos()
            dgColumns.Refresh()
        End If
    End Sub

    Private Sub btnInitDefaultPropertyTypes_Click(sender As Object, e As EventArgs) Handles btnInitDefaultPropertyTypes.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure? This will change any existing property types.", "Intialize Default Property Types", MessageBoxButtons.YesNo)
        If result = Windows.Forms.DialogResult.Yes Then
            ' Follows the same steps as the default code templates, but for property types.
            Dim settings As BuildSettings = ObtainCurrentSettings()
            m_Database.SetProperties(settings)
            UpdateGridCombos()
            dgColumns.Refresh()
        End If
    End Sub

    Private Sub tsbDataTypeMapping_Click(sender As Object, e As EventArgs) Handles tsbDataTypeMapping.Click
        ' go to custom DB type maps 
        Dim mapSettings As List(Of DataTypeMapSetting) = ObtainDataTypeMappings()

        ' show form
        Dim mapsForm As New FormDatabaseTypeMapping()
        mapsForm.SetDatasource(mapSettings)
        mapsForm.ShowDialog()
        ' Changes are written back only when the mapping form reports SaveChanges. They reach disk
        ' when the form closes and My.Settings.Save runs.
        If mapsForm.SaveChanges Then
            SaveDataTypeMappings(mapsForm.DataSource)
        End If

    End Sub

    Private Sub SaveDataTypeMappings(ByVal mappings As IList(Of DataTypeMapSetting))
        For Each item As DataTypeMapSetting In mappings
            ' Each DatabaseType string is used as a settings property name, such as "Int32_cs". It
            ' has to match an existing setting, or the settings indexer throws.
            My.Settings(item.DatabaseType) = item.DotNetType
        Next
    End Sub

    ''' <summary>
    ''' Shared, so it can be called without a form instance. It returns the 20 C# entries followed
    ''' by the 20 VB entries. Their names are the keys that SaveDataTypeMappings writes back.
    ''' </summary>
    Public Shared Function ObtainDataTypeMappings() As List(Of DataTypeMapSetting)
        Dim mapSettings As List(Of DataTypeMapSetting) = FormCodeConfigure.ObtainDataTypeMappingsCS()
        Dim mappingsVB As List(Of DataTypeMapSetting) = FormCodeConfigure.ObtainDataTypeMappingsVB()

        ' Add both collections to the list.
        mapSettings.AddRange(mappingsVB)
        Return mapSettings
    End Function

    Public Shared Function ObtainDataTypeMappingsCS() As List(Of DataTypeMapSetting)
        Dim settingsCS As New List(Of DataTypeMapSetting)

        ' Each entry pairs a settings name with its currently stored .NET type text, so editing
        ' and saving a mapping goes back to the same setting.
        settingsCS.Add(New DataTypeMapSetting("AnsiStringFixedLength_cs", My.Settings.AnsiStringFixedLength_cs))
        settingsCS.Add(New DataTypeMapSetting("AnsiString_cs", My.Settings.AnsiString_cs))
        settingsCS.Add(New DataTypeMapSetting("Binary_cs", My.Settings.Binary_cs))
        settingsCS.Add(New DataTypeMapSetting("Boolean_cs", My.Settings.Boolean_cs))
        settingsCS.Add(New DataTypeMapSetting("Byte_cs", My.Settings.Byte_cs))
        settingsCS.Add(New DataTypeMapSetting("Currency_cs", My.Settings.Currency_cs))
        settingsCS.Add(New DataTypeMapSetting("DateTime2_cs", My.Settings.DateTime2_cs))
        settingsCS.Add(New DataTypeMapSetting("DateTimeOffset_cs", My.Settings.DateTimeOffset_cs))
        settingsCS.Add(New DataTypeMapSetting("DateTime_cs", My.Settings.DateTime_cs))
        settingsCS.Add(New DataTypeMapSetting("Date_cs", My.Settings.Date_cs))
        settingsCS.Add(New DataTypeMapSetting("Decimal_cs", My.Settings.Decimal_cs))
        settingsCS.Add(New DataTypeMapSetting("Double_cs", My.Settings.Double_cs))
        settingsCS.Add(New DataTypeMapSetting("Guid_cs", My.Settings.Guid_cs))
        settingsCS.Add(New DataTypeMapSetting("Int16_cs", My.Settings.Int16_cs))
        settingsCS.Add(New DataTypeMapSetting("Int32_cs", My.Settings.Int32_cs))
        settingsCS.Add(New DataTypeMapSetting("Int64_cs", My.Settings.Int64_cs))
        settingsCS.Add(New DataTypeMapSetting("Single_cs", My.Settings.Single_cs))
        settingsCS.Add(New DataTypeMapSetting("String_cs", My.Settings.String_cs))
        settingsCS.Add(New DataTypeMapSetting("StringFixedLength_cs", My.Settings.StringFixedLength_cs))
        settingsCS.Add(New DataTypeMapSetting("Time_cs", My.Settings.Time_cs))
        Return settingsCS
    End Function

    Public Shared Function ObtainDataTypeMappingsVB() As List(Of DataTypeMapSetting)
        Dim settingsVB As New List(Of DataTypeMapSetting)

        ' Uses the same 20 database types as the C# list, with the "_vb" suffix on each name.
        settingsVB.Add(New DataTypeMapSetting("AnsiStringFixedLength_vb", My.Settings.AnsiStringFixedLength_vb))
        settingsVB.Add(New DataTypeMapSetting("AnsiString_vb", My.Settings.AnsiString_vb))
        settingsVB.Add(New DataTypeMapSetting("Binary_vb", My.Settings.Binary_vb))
        settingsVB.Add(New DataTypeMapSetting("Boolean_vb", My.Settings.Boolean_vb))
        settingsVB.Add(New DataTypeMapSetting("Byte_vb", My.Settings.Byte_vb))
        settingsVB.Add(New DataTypeMapSetting("Currency_vb", My.Settings.Currency_vb))
        settingsVB.Add(New DataTypeMapSetting("DateTime2_vb", My.Settings.DateTime2_vb))
        settingsVB.Add(New DataTypeMapSetting("DateTimeOffset_vb", My.Settings.DateTimeOffset_vb))
        settingsVB.Add(New DataTypeMapSetting("DateTime_vb", My.Settings.DateTime_vb))
        settingsVB.Add(New DataTypeMapSetting("Date_vb", My.Settings.Date_vb))
        settingsVB.Add(New DataTypeMapSetting("Decimal_vb", My.Settings.Decimal_vb))
        settingsVB.Add(New DataTypeMapSetting("Double_vb", My.Settings.Double_vb))
        settingsVB.Add(New DataTypeMapSetting("Guid_vb", My.Settings.Guid_vb))
        settingsVB.Add(New DataTypeMapSetting("Int16_vb", My.Settings.Int16_vb))
        settingsVB.Add(New DataTypeMapSetting("Int32_vb", My.Settings.Int32_vb))
        settingsVB.Add(New DataTypeMapSetting("Int64_vb", My.Settings.Int64_vb))
        settingsVB.Add(New DataTypeMapSetting("Single_vb", My.Settings.Single_vb))
        settingsVB.Add(New DataTypeMapSetting("String_vb", My.Settings.String_vb))
        settingsVB.Add(New DataTypeMapSetting("StringFixedLength_vb", My.Settings.StringFixedLength_vb))
        settingsVB.Add(New DataTypeMapSetting("Time_vb", My.Settings.Time_vb))
        Return settingsVB
    End Function

    Private Sub cmbDefaultProprtyTemplate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDefaultProprtyTemplate.SelectedIndexChanged
        ' Also fires when LoadDatabaseSchema sets the DataSource and when a language button sets
        ' SelectedItem. In both cases m_Database is already assigned.
        m_Database.DefaultPropertyTemplate = CType(cmbDefaultProprtyTemplate.SelectedItem, TemplateInfo)
    End Sub

    Private Sub btnExplore_Click(sender As Object, e As EventArgs) Handles btnExplore.Click
        ' A blank or whitespace-only path does nothing. Otherwise Explorer opens the folder given
        ' as its argument.
        If tbOutputFolder.Text.Trim.Length > 0 Then
            System.Diagnostics.Process.Start("explorer.exe", tbOutputFolder.Text)
        End If
    End Sub

    Private Sub btnShowTemplates_Click(sender As Object, e As EventArgs) Handles btnShowTemplates.Click
        If tbTemplatesFolder.Text.Trim.Length > 0 Then
            System.Diagnostics.Process.Start("explorer.exe", tbTemplatesFolder.Text)
        End If
    End Sub

    Private Sub btnTemplatesFolderDialog_Click(sender As Object, e As EventArgs) Handles btnTemplatesFolderDialog.Click
        ShowTemplateFolderDialog()
    End Sub

#End Region
    ''' <summary>
    ''' Set in FormCodeConfigure_Load. tsbHelp_Click reads it, so Load must have run before the help
    ''' button is used.
    ''' </summary>
    Private m_HelpDocumentPath As String
    Private Sub tsbHelp_Click(sender As Object, e As EventArgs) Handles tsbHelp.Click
        ' m_HelpDocumentPath holds the full path of the help document set in Load. Process.Start opens
        ' it with the program associated with its file type.
        If m_HelpDocumentPath.Trim.Length > 0 Then
            System.Diagnostics.Process.Start(m_HelpDocumentPath)
        End If
    End Sub
End Class
