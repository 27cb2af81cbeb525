' Dialog where the user picks a database provider and a connection string, tests the connection,
' and hands both back to the caller. On load it finds provider classes in the DataProviders folder
' and turns them into ISchemaFactory instances. It also reads saved connection strings from the
' user's application data folder, then binds both lists to the two combo boxes. Analyze stores the
' connection string in Database and hides the form with an OK result, so the caller reads Database
' and SelectedSchema after the dialog returns. Cancel only sets the result.
Imports PribeNix.Symbiotic

Public Class FormDatabaseConnection

    Private m_Database As New PribeNix.SymbioticClassBuilder.DatabaseDefinition
    Private m_schemas As IList(Of ISchemaFactory)
    Private m_Connections As IList(Of String)

    ''' <summary>
    ''' Both lists must be filled before they are bound below. If no provider is found, m_schemas is
    ''' an empty list and the type combo stays empty.
    ''' </summary>
    Private Sub FormDatabaseConnection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ObtainSchemaAdapters()
        ObtainConnections()
        ' An array binds by its element type, ISchemaFactory; Mono reads a list's display property
        ' from its first item's class, which fails on the other providers' classes.
        cmbDatabaseType.DataSource = m_schemas.ToArray()
        cmbDatabaseType.DisplayMember = "SupportedDatabaseTypeName"
        cmbConnections.DataSource = m_Connections
    End Sub

    Private Sub ObtainConnections()
        ' The tooltip shows the folder the connection list is read from, so the user can find the
        ' file that fills the dropdown.
        Dim dropdownSource As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        ToolTip1.SetToolTip(lblConnection, "Dropdown source: " & dropdownSource)
        m_Connections = PribeNix.SymbioticClassBuilder.DatabaseDefinition.LoadConnections(dropdownSource)
    End Sub

    Private Sub ObtainSchemaAdapters()
        ' Providers are searched in the DataProviders folder under the program's base directory. A
        ' missing folder makes Directory.GetFileSystemEntries throw. The path is joined without a backslash:
        ' Mono finds a driver's own .config (SQLite's native library map) only beside a real path.
        Dim adapters As Collections.ObjectModel.Collection(Of IAdapterItem) = SchemaAdapterServices.FindProviders(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataProviders"),
                                                                                                                  "ISchemaFactory")
        m_schemas = SchemaAdapterFactory.ObtainSchemaFactories(adapters)
    End Sub

    Private Sub btnTestConnection_Click(sender As Object, e As EventArgs) Handles btnTestConnection.Click

        ' Uses whatever is in the connection combo's text, typed or picked, together with the
        ' selected provider. Any exception from building the factory or opening the connection is
        ' shown in full, stack trace included, in FormError rather than leaving the handler.
        Try
            Dim schema As ISchemaFactory = SelectedSchema

            If schema IsNot Nothing Then
                Dim factory As IDatabaseTypesFactory = schema.ObtainDatabaseTypesFactory
                factory.ConnectionString = cmbConnections.Text
                factory.CreateConnection()
                MessageBox.Show("Connection succeeded.", "Test connection")
            Else
                MessageBox.Show("You must select a database type.", "Test connection")
            End If
        Catch ex As Exception
            Dim err As New FormError
            err.txtError.Text = ex.ToString
            err.ShowDialog()
        End Try
    End Sub

    Public ReadOnly Property SelectedSchema As ISchemaFactory
        Get
            ' Returns Nothing when no provider is selected. Otherwise the item is one of the
            ' ISchemaFactory instances bound on load, so the cast holds.
            If cmbDatabaseType.SelectedItem Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(cmbDatabaseType.SelectedItem, ISchemaFactory)
        End Get
    End Property

    Private Sub btnAnalize_Click(sender As Object, e As EventArgs) Handles btnAnalize.Click
        ' Only the connection string goes into Database; the chosen provider stays in
        ' SelectedSchema. Hiding rather than closing keeps the form and its values alive for the
        ' caller to read.
        m_Database.ConnectionString = cmbConnections.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Hide()
    End Sub

    Public ReadOnly Property Database As PribeNix.SymbioticClassBuilder.DatabaseDefinition
        Get
            Return m_Database
        End Get
    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOpenFile_Click(sender As Object, e As EventArgs) Handles btnOpenFile.Click
        ' Opens the connections file with whatever program the system associates with it, so the
        ' user can edit the list behind the dropdown. ObtainConnections runs only on Load, so
        ' edits show up only when the form loads again.
        Dim dropdownSource As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DatabaseConnections.txt"
        Process.Start(dropdownSource)
    End Sub
End Class
