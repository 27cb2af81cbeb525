<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDatabaseConnection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmbDatabaseType = New System.Windows.Forms.ComboBox
        Me.lblConnection = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnTestConnection = New System.Windows.Forms.Button
        Me.btnAnalize = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cmbConnections = New System.Windows.Forms.ComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmbDatabaseType
        '
        Me.cmbDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatabaseType.FormattingEnabled = True
        Me.cmbDatabaseType.Location = New System.Drawing.Point(110, 12)
        Me.cmbDatabaseType.Name = "cmbDatabaseType"
        Me.cmbDatabaseType.Size = New System.Drawing.Size(434, 21)
        Me.cmbDatabaseType.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cmbDatabaseType, "Supported database types.")
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = True
        Me.lblConnection.Location = New System.Drawing.Point(12, 48)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(92, 13)
        Me.lblConnection.TabIndex = 2
        Me.lblConnection.Text = "Connection string:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Database type:"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Location = New System.Drawing.Point(15, 104)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(116, 23)
        Me.btnTestConnection.TabIndex = 4
        Me.btnTestConnection.Text = "Test connection"
        Me.btnTestConnection.UseVisualStyleBackColor = True
        '
        'btnAnalize
        '
        Me.btnAnalize.Location = New System.Drawing.Point(153, 104)
        Me.btnAnalize.Name = "btnAnalize"
        Me.btnAnalize.Size = New System.Drawing.Size(116, 23)
        Me.btnAnalize.TabIndex = 5
        Me.btnAnalize.Text = "Done"
        Me.btnAnalize.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(339, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(116, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmbConnections
        '
        Me.cmbConnections.FormattingEnabled = True
        Me.cmbConnections.Location = New System.Drawing.Point(15, 64)
        Me.cmbConnections.Name = "cmbConnections"
        Me.cmbConnections.Size = New System.Drawing.Size(529, 21)
        Me.cmbConnections.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.cmbConnections, "Dropdown is populated from text file ""DatabaseConnections.txt"" in application path" & _
                ".")
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(554, 65)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(27, 20)
        Me.btnOpenFile.TabIndex = 8
        Me.btnOpenFile.Text = ".."
        Me.ToolTip1.SetToolTip(Me.btnOpenFile, "Opens the drop down source file.")
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'FormDatabaseConnection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(593, 149)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.cmbConnections)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAnalize)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.cmbDatabaseType)
        Me.Name = "FormDatabaseConnection"
        Me.Text = "Database Connection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbDatabaseType As System.Windows.Forms.ComboBox
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents btnAnalize As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbConnections As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
End Class
