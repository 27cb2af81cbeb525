<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormCodeConfigure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCodeConfigure))
        Me.cbAddDatabaseTypesFactory = New System.Windows.Forms.CheckBox()
        Me.rbVB = New System.Windows.Forms.RadioButton()
        Me.rbCS = New System.Windows.Forms.RadioButton()
        Me.dgTablesViews = New System.Windows.Forms.DataGridView()
        Me.dgColumns = New System.Windows.Forms.DataGridView()
        Me.cbIncludeAll = New System.Windows.Forms.CheckBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.tpTablesAndViews = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.tpSettings = New System.Windows.Forms.TabPage()
        Me.btnShowTemplates = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnTemplatesFolderDialog = New System.Windows.Forms.Button()
        Me.tbTemplatesFolder = New System.Windows.Forms.TextBox()
        Me.cbDontAddValidationAttributes = New System.Windows.Forms.CheckBox()
        Me.btnExplore = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbDefaultProprtyTemplate = New System.Windows.Forms.ComboBox()
        Me.btnInitDefaultPropertyTypes = New System.Windows.Forms.Button()
        Me.btnInitDefaultCodeTemplates = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbDontAddAttributes = New System.Windows.Forms.CheckBox()
        Me.cbMakeNullableColumnsNullableTypes = New System.Windows.Forms.CheckBox()
        Me.tbConnection = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnFolderDialog = New System.Windows.Forms.Button()
        Me.tbOutputFolder = New System.Windows.Forms.TextBox()
        Me.cbMakeClassesPartial = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbLibImports = New System.Windows.Forms.TextBox()
        Me.tbInheritClass = New System.Windows.Forms.TextBox()
        Me.cbMakeAllClassesInherit = New System.Windows.Forms.CheckBox()
        Me.tbNamespace = New System.Windows.Forms.TextBox()
        Me.cbIncludeNamespace = New System.Windows.Forms.CheckBox()
        Me.cbMakeSerializable = New System.Windows.Forms.CheckBox()
        Me.cbAddDebuggerDisplayAttributes = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpColumns = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbIncludeAllColumns = New System.Windows.Forms.CheckBox()
        Me.tpInterfaces = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.cmbInterfaces = New System.Windows.Forms.ComboBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.dgInterfaces = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbOpenDatabase = New System.Windows.Forms.ToolStripButton()
        Me.tsbCreateCode = New System.Windows.Forms.ToolStripButton()
        Me.tsbDataTypeMapping = New System.Windows.Forms.ToolStripButton()
        Me.tsbAbout = New System.Windows.Forms.ToolStripButton()
        Me.tsbHelp = New System.Windows.Forms.ToolStripButton()
        CType(Me.dgTablesViews, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tpTablesAndViews.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tpSettings.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpColumns.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tpInterfaces.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgInterfaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbAddDatabaseTypesFactory
        '
        Me.cbAddDatabaseTypesFactory.AutoSize = True
        Me.cbAddDatabaseTypesFactory.Location = New System.Drawing.Point(242, 178)
        Me.cbAddDatabaseTypesFactory.Name = "cbAddDatabaseTypesFactory"
        Me.cbAddDatabaseTypesFactory.Size = New System.Drawing.Size(185, 17)
        Me.cbAddDatabaseTypesFactory.TabIndex = 2
        Me.cbAddDatabaseTypesFactory.Text = "Add DatabaseTypesFactory class"
        Me.ToolTip1.SetToolTip(Me.cbAddDatabaseTypesFactory, "Adds a DatabaseTypesFactory class to output folder.")
        Me.cbAddDatabaseTypesFactory.UseVisualStyleBackColor = True
        '
        'rbVB
        '
        Me.rbVB.AutoSize = True
        Me.rbVB.Location = New System.Drawing.Point(113, 24)
        Me.rbVB.Name = "rbVB"
        Me.rbVB.Size = New System.Drawing.Size(55, 17)
        Me.rbVB.TabIndex = 1
        Me.rbVB.Text = "vb.net"
        Me.ToolTip1.SetToolTip(Me.rbVB, "VB.NET lanhuage selection.")
        Me.rbVB.UseVisualStyleBackColor = True
        '
        'rbCS
        '
        Me.rbCS.AutoSize = True
        Me.rbCS.Location = New System.Drawing.Point(69, 24)
        Me.rbCS.Name = "rbCS"
        Me.rbCS.Size = New System.Drawing.Size(38, 17)
        Me.rbCS.TabIndex = 0
        Me.rbCS.Text = "c#"
        Me.ToolTip1.SetToolTip(Me.rbCS, "C# lanaguage selection.")
        Me.rbCS.UseVisualStyleBackColor = True
        '
        'dgTablesViews
        '
        Me.dgTablesViews.AllowUserToAddRows = False
        Me.dgTablesViews.AllowUserToDeleteRows = False
        Me.dgTablesViews.AllowUserToResizeRows = False
        Me.dgTablesViews.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTablesViews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgTablesViews.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgTablesViews.Location = New System.Drawing.Point(3, 28)
        Me.dgTablesViews.Name = "dgTablesViews"
        Me.dgTablesViews.RowHeadersVisible = False
        Me.dgTablesViews.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgTablesViews.Size = New System.Drawing.Size(433, 493)
        Me.dgTablesViews.TabIndex = 3
        '
        'dgColumns
        '
        Me.dgColumns.AllowUserToAddRows = False
        Me.dgColumns.AllowUserToDeleteRows = False
        Me.dgColumns.AllowUserToResizeRows = False
        Me.dgColumns.CausesValidation = False
        Me.dgColumns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgColumns.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgColumns.Location = New System.Drawing.Point(3, 32)
        Me.dgColumns.Name = "dgColumns"
        Me.dgColumns.RowHeadersVisible = False
        Me.dgColumns.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgColumns.ShowCellErrors = False
        Me.dgColumns.ShowRowErrors = False
        Me.dgColumns.Size = New System.Drawing.Size(671, 489)
        Me.dgColumns.TabIndex = 4
        '
        'cbIncludeAll
        '
        Me.cbIncludeAll.Location = New System.Drawing.Point(3, 3)
        Me.cbIncludeAll.Name = "cbIncludeAll"
        Me.cbIncludeAll.Size = New System.Drawing.Size(75, 16)
        Me.cbIncludeAll.TabIndex = 4
        Me.cbIncludeAll.Text = "Include All"
        Me.ToolTip1.SetToolTip(Me.cbIncludeAll, "Marks/Unmarks all tables as included.")
        Me.cbIncludeAll.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1136, 550)
        Me.SplitContainer1.SplitterDistance = 447
        Me.SplitContainer1.TabIndex = 7
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.tpTablesAndViews)
        Me.TabControl2.Controls.Add(Me.tpSettings)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(447, 550)
        Me.TabControl2.TabIndex = 6
        '
        'tpTablesAndViews
        '
        Me.tpTablesAndViews.Controls.Add(Me.dgTablesViews)
        Me.tpTablesAndViews.Controls.Add(Me.Panel3)
        Me.tpTablesAndViews.Location = New System.Drawing.Point(4, 22)
        Me.tpTablesAndViews.Name = "tpTablesAndViews"
        Me.tpTablesAndViews.Padding = New System.Windows.Forms.Padding(3)
        Me.tpTablesAndViews.Size = New System.Drawing.Size(439, 524)
        Me.tpTablesAndViews.TabIndex = 0
        Me.tpTablesAndViews.Text = "Table / Views"
        Me.tpTablesAndViews.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cbIncludeAll)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(433, 25)
        Me.Panel3.TabIndex = 4
        '
        'tpSettings
        '
        Me.tpSettings.Controls.Add(Me.btnShowTemplates)
        Me.tpSettings.Controls.Add(Me.Label6)
        Me.tpSettings.Controls.Add(Me.btnTemplatesFolderDialog)
        Me.tpSettings.Controls.Add(Me.tbTemplatesFolder)
        Me.tpSettings.Controls.Add(Me.cbDontAddValidationAttributes)
        Me.tpSettings.Controls.Add(Me.btnExplore)
        Me.tpSettings.Controls.Add(Me.GroupBox1)
        Me.tpSettings.Controls.Add(Me.cbDontAddAttributes)
        Me.tpSettings.Controls.Add(Me.cbMakeNullableColumnsNullableTypes)
        Me.tpSettings.Controls.Add(Me.tbConnection)
        Me.tpSettings.Controls.Add(Me.Label4)
        Me.tpSettings.Controls.Add(Me.Label3)
        Me.tpSettings.Controls.Add(Me.btnFolderDialog)
        Me.tpSettings.Controls.Add(Me.tbOutputFolder)
        Me.tpSettings.Controls.Add(Me.cbMakeClassesPartial)
        Me.tpSettings.Controls.Add(Me.Label2)
        Me.tpSettings.Controls.Add(Me.tbLibImports)
        Me.tpSettings.Controls.Add(Me.tbInheritClass)
        Me.tpSettings.Controls.Add(Me.cbMakeAllClassesInherit)
        Me.tpSettings.Controls.Add(Me.tbNamespace)
        Me.tpSettings.Controls.Add(Me.cbIncludeNamespace)
        Me.tpSettings.Controls.Add(Me.cbMakeSerializable)
        Me.tpSettings.Controls.Add(Me.cbAddDebuggerDisplayAttributes)
        Me.tpSettings.Controls.Add(Me.cbAddDatabaseTypesFactory)
        Me.tpSettings.Location = New System.Drawing.Point(4, 22)
        Me.tpSettings.Name = "tpSettings"
        Me.tpSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSettings.Size = New System.Drawing.Size(439, 524)
        Me.tpSettings.TabIndex = 1
        Me.tpSettings.Text = "Settings"
        Me.tpSettings.UseVisualStyleBackColor = True
        '
        'btnShowTemplates
        '
        Me.btnShowTemplates.Location = New System.Drawing.Point(378, 299)
        Me.btnShowTemplates.Name = "btnShowTemplates"
        Me.btnShowTemplates.Size = New System.Drawing.Size(51, 25)
        Me.btnShowTemplates.TabIndex = 32
        Me.btnShowTemplates.Text = "Explore"
        Me.ToolTip1.SetToolTip(Me.btnShowTemplates, "Opens a folder selection dialog.")
        Me.btnShowTemplates.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 305)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Template Folder:"
        '
        'btnTemplatesFolderDialog
        '
        Me.btnTemplatesFolderDialog.Location = New System.Drawing.Point(93, 299)
        Me.btnTemplatesFolderDialog.Name = "btnTemplatesFolderDialog"
        Me.btnTemplatesFolderDialog.Size = New System.Drawing.Size(22, 25)
        Me.btnTemplatesFolderDialog.TabIndex = 30
        Me.btnTemplatesFolderDialog.Text = ".."
        Me.ToolTip1.SetToolTip(Me.btnTemplatesFolderDialog, "Opens a folder selection dialog.")
        Me.btnTemplatesFolderDialog.UseVisualStyleBackColor = True
        '
        'tbTemplatesFolder
        '
        Me.tbTemplatesFolder.Location = New System.Drawing.Point(121, 302)
        Me.tbTemplatesFolder.Name = "tbTemplatesFolder"
        Me.tbTemplatesFolder.Size = New System.Drawing.Size(251, 20)
        Me.tbTemplatesFolder.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.tbTemplatesFolder, "The output folder.")
        '
        'cbDontAddValidationAttributes
        '
        Me.cbDontAddValidationAttributes.AutoSize = True
        Me.cbDontAddValidationAttributes.Location = New System.Drawing.Point(242, 244)
        Me.cbDontAddValidationAttributes.Name = "cbDontAddValidationAttributes"
        Me.cbDontAddValidationAttributes.Size = New System.Drawing.Size(167, 17)
        Me.cbDontAddValidationAttributes.TabIndex = 28
        Me.cbDontAddValidationAttributes.Text = "Don't add Validation attributes"
        Me.ToolTip1.SetToolTip(Me.cbDontAddValidationAttributes, "Prevents the the creation of validation attributes.")
        Me.cbDontAddValidationAttributes.UseVisualStyleBackColor = True
        '
        'btnExplore
        '
        Me.btnExplore.Location = New System.Drawing.Point(378, 273)
        Me.btnExplore.Name = "btnExplore"
        Me.btnExplore.Size = New System.Drawing.Size(51, 25)
        Me.btnExplore.TabIndex = 27
        Me.btnExplore.Text = "Explore"
        Me.ToolTip1.SetToolTip(Me.btnExplore, "Opens a folder selection dialog.")
        Me.btnExplore.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmbDefaultProprtyTemplate)
        Me.GroupBox1.Controls.Add(Me.btnInitDefaultPropertyTypes)
        Me.GroupBox1.Controls.Add(Me.btnInitDefaultCodeTemplates)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rbVB)
        Me.GroupBox1.Controls.Add(Me.rbCS)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 53)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(421, 119)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Language Settings"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(130, 13)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Default Property Template"
        '
        'cmbDefaultProprtyTemplate
        '
        Me.cmbDefaultProprtyTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultProprtyTemplate.FormattingEnabled = True
        Me.cmbDefaultProprtyTemplate.Location = New System.Drawing.Point(142, 78)
        Me.cmbDefaultProprtyTemplate.Name = "cmbDefaultProprtyTemplate"
        Me.cmbDefaultProprtyTemplate.Size = New System.Drawing.Size(262, 21)
        Me.cmbDefaultProprtyTemplate.TabIndex = 26
        '
        'btnInitDefaultPropertyTypes
        '
        Me.btnInitDefaultPropertyTypes.Enabled = False
        Me.btnInitDefaultPropertyTypes.Location = New System.Drawing.Point(164, 44)
        Me.btnInitDefaultPropertyTypes.Name = "btnInitDefaultPropertyTypes"
        Me.btnInitDefaultPropertyTypes.Size = New System.Drawing.Size(152, 21)
        Me.btnInitDefaultPropertyTypes.TabIndex = 25
        Me.btnInitDefaultPropertyTypes.Text = "Init default property types"
        Me.ToolTip1.SetToolTip(Me.btnInitDefaultPropertyTypes, "Sets the default types for properties based on the database column type and settin" &
        "gs.")
        Me.btnInitDefaultPropertyTypes.UseVisualStyleBackColor = True
        '
        'btnInitDefaultCodeTemplates
        '
        Me.btnInitDefaultCodeTemplates.Enabled = False
        Me.btnInitDefaultCodeTemplates.Location = New System.Drawing.Point(6, 44)
        Me.btnInitDefaultCodeTemplates.Name = "btnInitDefaultCodeTemplates"
        Me.btnInitDefaultCodeTemplates.Size = New System.Drawing.Size(152, 21)
        Me.btnInitDefaultCodeTemplates.TabIndex = 24
        Me.btnInitDefaultCodeTemplates.Text = "Init default code templates"
        Me.ToolTip1.SetToolTip(Me.btnInitDefaultCodeTemplates, "Sets the default templates for all classes and properties.")
        Me.btnInitDefaultCodeTemplates.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Language:"
        '
        'cbDontAddAttributes
        '
        Me.cbDontAddAttributes.AutoSize = True
        Me.cbDontAddAttributes.Location = New System.Drawing.Point(242, 221)
        Me.cbDontAddAttributes.Name = "cbDontAddAttributes"
        Me.cbDontAddAttributes.Size = New System.Drawing.Size(146, 17)
        Me.cbDontAddAttributes.TabIndex = 23
        Me.cbDontAddAttributes.Text = "Don't add ORM attributes"
        Me.ToolTip1.SetToolTip(Me.cbDontAddAttributes, "Prevents the creation of ORM attributes.")
        Me.cbDontAddAttributes.UseVisualStyleBackColor = True
        '
        'cbMakeNullableColumnsNullableTypes
        '
        Me.cbMakeNullableColumnsNullableTypes.AutoSize = True
        Me.cbMakeNullableColumnsNullableTypes.Checked = True
        Me.cbMakeNullableColumnsNullableTypes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbMakeNullableColumnsNullableTypes.Location = New System.Drawing.Point(11, 221)
        Me.cbMakeNullableColumnsNullableTypes.Name = "cbMakeNullableColumnsNullableTypes"
        Me.cbMakeNullableColumnsNullableTypes.Size = New System.Drawing.Size(205, 17)
        Me.cbMakeNullableColumnsNullableTypes.TabIndex = 22
        Me.cbMakeNullableColumnsNullableTypes.Text = "Make Nullable columns Nullable types"
        Me.ToolTip1.SetToolTip(Me.cbMakeNullableColumnsNullableTypes, "Makes all property types nullable when database column is nullable.")
        Me.cbMakeNullableColumnsNullableTypes.UseVisualStyleBackColor = True
        '
        'tbConnection
        '
        Me.tbConnection.Location = New System.Drawing.Point(13, 27)
        Me.tbConnection.Name = "tbConnection"
        Me.tbConnection.ReadOnly = True
        Me.tbConnection.Size = New System.Drawing.Size(416, 20)
        Me.tbConnection.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.tbConnection, "The output folder.")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Connection:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 279)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Output Folder:"
        '
        'btnFolderDialog
        '
        Me.btnFolderDialog.Location = New System.Drawing.Point(93, 273)
        Me.btnFolderDialog.Name = "btnFolderDialog"
        Me.btnFolderDialog.Size = New System.Drawing.Size(22, 25)
        Me.btnFolderDialog.TabIndex = 18
        Me.btnFolderDialog.Text = ".."
        Me.ToolTip1.SetToolTip(Me.btnFolderDialog, "Opens a folder selection dialog.")
        Me.btnFolderDialog.UseVisualStyleBackColor = True
        '
        'tbOutputFolder
        '
        Me.tbOutputFolder.Location = New System.Drawing.Point(121, 276)
        Me.tbOutputFolder.Name = "tbOutputFolder"
        Me.tbOutputFolder.Size = New System.Drawing.Size(251, 20)
        Me.tbOutputFolder.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.tbOutputFolder, "The output folder.")
        '
        'cbMakeClassesPartial
        '
        Me.cbMakeClassesPartial.AutoSize = True
        Me.cbMakeClassesPartial.Location = New System.Drawing.Point(242, 201)
        Me.cbMakeClassesPartial.Name = "cbMakeClassesPartial"
        Me.cbMakeClassesPartial.Size = New System.Drawing.Size(122, 17)
        Me.cbMakeClassesPartial.TabIndex = 16
        Me.cbMakeClassesPartial.Text = "Make classes partial"
        Me.ToolTip1.SetToolTip(Me.cbMakeClassesPartial, "Marks all classes as partial.")
        Me.cbMakeClassesPartial.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 451)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Class Imports:"
        '
        'tbLibImports
        '
        Me.tbLibImports.Location = New System.Drawing.Point(8, 467)
        Me.tbLibImports.Multiline = True
        Me.tbLibImports.Name = "tbLibImports"
        Me.tbLibImports.Size = New System.Drawing.Size(421, 51)
        Me.tbLibImports.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.tbLibImports, "Import lines to add to the class.")
        '
        'tbInheritClass
        '
        Me.tbInheritClass.Enabled = False
        Me.tbInheritClass.Location = New System.Drawing.Point(11, 424)
        Me.tbInheritClass.Name = "tbInheritClass"
        Me.tbInheritClass.Size = New System.Drawing.Size(418, 20)
        Me.tbInheritClass.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.tbInheritClass, "The class name to inherit.")
        '
        'cbMakeAllClassesInherit
        '
        Me.cbMakeAllClassesInherit.AutoSize = True
        Me.cbMakeAllClassesInherit.Location = New System.Drawing.Point(11, 401)
        Me.cbMakeAllClassesInherit.Name = "cbMakeAllClassesInherit"
        Me.cbMakeAllClassesInherit.Size = New System.Drawing.Size(135, 17)
        Me.cbMakeAllClassesInherit.TabIndex = 12
        Me.cbMakeAllClassesInherit.Text = "Make all classes inherit"
        Me.ToolTip1.SetToolTip(Me.cbMakeAllClassesInherit, "Makes all the classes inherit another class.")
        Me.cbMakeAllClassesInherit.UseVisualStyleBackColor = True
        '
        'tbNamespace
        '
        Me.tbNamespace.Enabled = False
        Me.tbNamespace.Location = New System.Drawing.Point(11, 362)
        Me.tbNamespace.Name = "tbNamespace"
        Me.tbNamespace.Size = New System.Drawing.Size(418, 20)
        Me.tbNamespace.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.tbNamespace, "The namespace name.")
        '
        'cbIncludeNamespace
        '
        Me.cbIncludeNamespace.AutoSize = True
        Me.cbIncludeNamespace.Location = New System.Drawing.Point(11, 339)
        Me.cbIncludeNamespace.Name = "cbIncludeNamespace"
        Me.cbIncludeNamespace.Size = New System.Drawing.Size(121, 17)
        Me.cbIncludeNamespace.TabIndex = 10
        Me.cbIncludeNamespace.Text = "Include Namespace"
        Me.ToolTip1.SetToolTip(Me.cbIncludeNamespace, "Add a namespace to the class.")
        Me.cbIncludeNamespace.UseVisualStyleBackColor = True
        '
        'cbMakeSerializable
        '
        Me.cbMakeSerializable.AutoSize = True
        Me.cbMakeSerializable.Checked = True
        Me.cbMakeSerializable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbMakeSerializable.Location = New System.Drawing.Point(11, 201)
        Me.cbMakeSerializable.Name = "cbMakeSerializable"
        Me.cbMakeSerializable.Size = New System.Drawing.Size(145, 17)
        Me.cbMakeSerializable.TabIndex = 9
        Me.cbMakeSerializable.Text = "Make classes serializable"
        Me.ToolTip1.SetToolTip(Me.cbMakeSerializable, "Marks all classes as serializable.")
        Me.cbMakeSerializable.UseVisualStyleBackColor = True
        '
        'cbAddDebuggerDisplayAttributes
        '
        Me.cbAddDebuggerDisplayAttributes.AutoSize = True
        Me.cbAddDebuggerDisplayAttributes.Location = New System.Drawing.Point(11, 178)
        Me.cbAddDebuggerDisplayAttributes.Name = "cbAddDebuggerDisplayAttributes"
        Me.cbAddDebuggerDisplayAttributes.Size = New System.Drawing.Size(175, 17)
        Me.cbAddDebuggerDisplayAttributes.TabIndex = 8
        Me.cbAddDebuggerDisplayAttributes.Text = "Add DebuggerDisplay attributes"
        Me.ToolTip1.SetToolTip(Me.cbAddDebuggerDisplayAttributes, "Adds a debugger display attribute to table objects. This aids the developer when " &
        "debugging.")
        Me.cbAddDebuggerDisplayAttributes.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpColumns)
        Me.TabControl1.Controls.Add(Me.tpInterfaces)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(685, 550)
        Me.TabControl1.TabIndex = 0
        '
        'tpColumns
        '
        Me.tpColumns.Controls.Add(Me.dgColumns)
        Me.tpColumns.Controls.Add(Me.Panel1)
        Me.tpColumns.Location = New System.Drawing.Point(4, 22)
        Me.tpColumns.Name = "tpColumns"
        Me.tpColumns.Padding = New System.Windows.Forms.Padding(3)
        Me.tpColumns.Size = New System.Drawing.Size(677, 524)
        Me.tpColumns.TabIndex = 0
        Me.tpColumns.Text = "Columns"
        Me.ToolTip1.SetToolTip(Me.tpColumns, "The columns for the selected table or view.")
        Me.tpColumns.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbIncludeAllColumns)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(671, 29)
        Me.Panel1.TabIndex = 5
        '
        'cbIncludeAllColumns
        '
        Me.cbIncludeAllColumns.Checked = True
        Me.cbIncludeAllColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbIncludeAllColumns.Location = New System.Drawing.Point(12, 8)
        Me.cbIncludeAllColumns.Name = "cbIncludeAllColumns"
        Me.cbIncludeAllColumns.Size = New System.Drawing.Size(75, 16)
        Me.cbIncludeAllColumns.TabIndex = 5
        Me.cbIncludeAllColumns.Text = "Include All"
        Me.ToolTip1.SetToolTip(Me.cbIncludeAllColumns, "Marks/Unmarks all columns as included.")
        Me.cbIncludeAllColumns.UseVisualStyleBackColor = True
        '
        'tpInterfaces
        '
        Me.tpInterfaces.Controls.Add(Me.GroupBox4)
        Me.tpInterfaces.Controls.Add(Me.dgInterfaces)
        Me.tpInterfaces.Location = New System.Drawing.Point(4, 22)
        Me.tpInterfaces.Name = "tpInterfaces"
        Me.tpInterfaces.Padding = New System.Windows.Forms.Padding(3)
        Me.tpInterfaces.Size = New System.Drawing.Size(677, 524)
        Me.tpInterfaces.TabIndex = 1
        Me.tpInterfaces.Text = "Interfaces"
        Me.ToolTip1.SetToolTip(Me.tpInterfaces, "Shows the interfaces you want to have implemented.")
        Me.tpInterfaces.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnAdd)
        Me.GroupBox4.Controls.Add(Me.cmbInterfaces)
        Me.GroupBox4.Controls.Add(Me.btnRemove)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox4.Location = New System.Drawing.Point(3, 439)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(671, 82)
        Me.GroupBox4.TabIndex = 18
        Me.GroupBox4.TabStop = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(249, 19)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(36, 28)
        Me.btnAdd.TabIndex = 15
        Me.btnAdd.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.btnAdd, "Adds the selected interface from the drop down combo to the grid.")
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'cmbInterfaces
        '
        Me.cmbInterfaces.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterfaces.FormattingEnabled = True
        Me.cmbInterfaces.ItemHeight = 13
        Me.cmbInterfaces.Location = New System.Drawing.Point(3, 53)
        Me.cmbInterfaces.Name = "cmbInterfaces"
        Me.cmbInterfaces.Size = New System.Drawing.Size(282, 21)
        Me.cmbInterfaces.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cmbInterfaces, "List of available interfaces to be added to the object.")
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(6, 19)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(62, 28)
        Me.btnRemove.TabIndex = 16
        Me.btnRemove.Text = "Remove"
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Removes the selected interface from the drop down combo to the grid.")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'dgInterfaces
        '
        Me.dgInterfaces.AllowUserToAddRows = False
        Me.dgInterfaces.AllowUserToDeleteRows = False
        Me.dgInterfaces.AllowUserToResizeRows = False
        Me.dgInterfaces.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgInterfaces.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgInterfaces.Location = New System.Drawing.Point(3, 3)
        Me.dgInterfaces.Name = "dgInterfaces"
        Me.dgInterfaces.ReadOnly = True
        Me.dgInterfaces.RowHeadersVisible = False
        Me.dgInterfaces.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgInterfaces.ShowRowErrors = False
        Me.dgInterfaces.Size = New System.Drawing.Size(671, 518)
        Me.dgInterfaces.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.dgInterfaces, "Shows all the selected interfaces to be implement for the object.")
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.StatusStrip1)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(1136, 572)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(1136, 597)
        Me.ToolStripContainer1.TabIndex = 13
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 550)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1136, 22)
        Me.StatusStrip1.TabIndex = 8
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'status
        '
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(1121, 17)
        Me.status.Spring = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpenDatabase, Me.tsbCreateCode, Me.tsbDataTypeMapping, Me.tsbAbout, Me.tsbHelp})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(373, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'tsbOpenDatabase
        '
        Me.tsbOpenDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbOpenDatabase.Image = CType(resources.GetObject("tsbOpenDatabase.Image"), System.Drawing.Image)
        Me.tsbOpenDatabase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenDatabase.Name = "tsbOpenDatabase"
        Me.tsbOpenDatabase.Size = New System.Drawing.Size(91, 22)
        Me.tsbOpenDatabase.Text = "Open Database"
        '
        'tsbCreateCode
        '
        Me.tsbCreateCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCreateCode.Image = CType(resources.GetObject("tsbCreateCode.Image"), System.Drawing.Image)
        Me.tsbCreateCode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCreateCode.Name = "tsbCreateCode"
        Me.tsbCreateCode.Size = New System.Drawing.Size(76, 22)
        Me.tsbCreateCode.Text = "Create Code"
        '
        'tsbDataTypeMapping
        '
        Me.tsbDataTypeMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDataTypeMapping.Image = CType(resources.GetObject("tsbDataTypeMapping.Image"), System.Drawing.Image)
        Me.tsbDataTypeMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDataTypeMapping.Name = "tsbDataTypeMapping"
        Me.tsbDataTypeMapping.Size = New System.Drawing.Size(114, 22)
        Me.tsbDataTypeMapping.Text = "Data Type Mapping"
        Me.tsbDataTypeMapping.ToolTipText = "Allows you to customize the mappings from the database data type to the dot net d" &
    "ata type."
        '
        'tsbAbout
        '
        Me.tsbAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAbout.Image = CType(resources.GetObject("tsbAbout.Image"), System.Drawing.Image)
        Me.tsbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbout.Name = "tsbAbout"
        Me.tsbAbout.Size = New System.Drawing.Size(44, 22)
        Me.tsbAbout.Text = "About"
        '
        'tsbHelp
        '
        Me.tsbHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbHelp.Image = CType(resources.GetObject("tsbHelp.Image"), System.Drawing.Image)
        Me.tsbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHelp.Name = "tsbHelp"
        Me.tsbHelp.Size = New System.Drawing.Size(36, 22)
        Me.tsbHelp.Text = "Help"
        '
        'FormCodeConfigure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1136, 597)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormCodeConfigure"
        Me.Text = "Symbiotic Class Generator "
        CType(Me.dgTablesViews, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.tpTablesAndViews.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.tpSettings.ResumeLayout(False)
        Me.tpSettings.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpColumns.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.tpInterfaces.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.dgInterfaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rbVB As RadioButton
    Friend WithEvents rbCS As RadioButton
    Friend WithEvents dgTablesViews As DataGridView
    Friend WithEvents dgColumns As DataGridView
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents dgInterfaces As DataGridView
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnRemove As Button
    Friend WithEvents cmbInterfaces As ComboBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tpColumns As TabPage
    Friend WithEvents tpInterfaces As TabPage
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents cbIncludeAll As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Panel1 As Panel
    Friend WithEvents cbIncludeAllColumns As CheckBox
    Friend WithEvents cbAddDatabaseTypesFactory As CheckBox
    Friend WithEvents ToolStripContainer1 As ToolStripContainer
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsbOpenDatabase As ToolStripButton
    Friend WithEvents tsbCreateCode As ToolStripButton
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents tpTablesAndViews As TabPage
    Friend WithEvents Panel3 As Panel
    Friend WithEvents tpSettings As TabPage
    Friend WithEvents Label1 As Label
    Friend WithEvents cbAddDebuggerDisplayAttributes As CheckBox
    Friend WithEvents cbMakeSerializable As CheckBox
    Friend WithEvents tbNamespace As TextBox
    Friend WithEvents cbIncludeNamespace As CheckBox
    Friend WithEvents tbInheritClass As TextBox
    Friend WithEvents cbMakeAllClassesInherit As CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tbLibImports As TextBox
    Friend WithEvents cbMakeClassesPartial As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents btnFolderDialog As Button
    Friend WithEvents tbOutputFolder As TextBox
    Friend WithEvents tbConnection As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents tsbAbout As ToolStripButton
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents status As ToolStripStatusLabel
    Friend WithEvents cbMakeNullableColumnsNullableTypes As CheckBox
    Friend WithEvents cbDontAddAttributes As CheckBox
    Friend WithEvents btnInitDefaultPropertyTypes As Button
    Friend WithEvents btnInitDefaultCodeTemplates As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents tsbDataTypeMapping As ToolStripButton
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbDefaultProprtyTemplate As ComboBox

    Friend WithEvents btnExplore As Button
    Friend WithEvents cbDontAddValidationAttributes As CheckBox
    Friend WithEvents btnShowTemplates As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents btnTemplatesFolderDialog As Button
    Friend WithEvents tbTemplatesFolder As TextBox
    Friend WithEvents tsbHelp As ToolStripButton
End Class
