<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDatabaseTypeMapping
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDatabaseTypeMapping))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbSaveChanges = New System.Windows.Forms.ToolStripButton()
        Me.dgvDataTypeMappings = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.dgvDataTypeMappings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSaveChanges})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(332, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbSaveChanges
        '
        Me.tsbSaveChanges.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSaveChanges.Image = CType(resources.GetObject("tsbSaveChanges.Image"), System.Drawing.Image)
        Me.tsbSaveChanges.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveChanges.Name = "tsbSaveChanges"
        Me.tsbSaveChanges.Size = New System.Drawing.Size(84, 22)
        Me.tsbSaveChanges.Text = "Save Changes"
        '
        'dgvDataTypeMappings
        '
        Me.dgvDataTypeMappings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDataTypeMappings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDataTypeMappings.Location = New System.Drawing.Point(0, 25)
        Me.dgvDataTypeMappings.Name = "dgvDataTypeMappings"
        Me.dgvDataTypeMappings.Size = New System.Drawing.Size(332, 365)
        Me.dgvDataTypeMappings.TabIndex = 1
        '
        'FormDatabaseTypeMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 390)
        Me.Controls.Add(Me.dgvDataTypeMappings)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "FormDatabaseTypeMapping"
        Me.Text = "Database Type Mapping"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.dgvDataTypeMappings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents dgvDataTypeMappings As System.Windows.Forms.DataGridView
    Friend WithEvents tsbSaveChanges As System.Windows.Forms.ToolStripButton
End Class
