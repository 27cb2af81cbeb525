''' <summary>
''' Grid dialog for editing a list of DataTypeMapSetting rows. Save sets SaveChanges and ends the
''' dialog with OK, and the caller decides from SaveChanges whether to keep the edits.
''' </summary>
Public Class FormDatabaseTypeMapping
    Private m_SaveChanges As Boolean
    Private m_DataSource As IList(Of DataTypeMapSetting)

    Property DataSource As IList(Of DataTypeMapSetting)
        Get
            Return m_DataSource
        End Get
        Set(value As System.Collections.Generic.IList(Of DataTypeMapSetting))
            m_DataSource = value
        End Set
    End Property

    Property SaveChanges As Boolean
        Get
            Return m_SaveChanges
        End Get
        Set(value As Boolean)
            m_SaveChanges = value
        End Set
    End Property

    Public Sub SetDatasource(data As IList(Of DataTypeMapSetting))
        ' The BindingList wraps the given list rather than copying it, so grid edits change the
        ' caller's list directly. The DataSource setter, by contrast, only stores a list and binds
        ' nothing.
        dgvDataTypeMappings.DataSource = New System.ComponentModel.BindingList(Of DataTypeMapSetting)(data)
        m_DataSource = data
    End Sub

    Private Sub tsbSaveChanges_Click(sender As Object, e As EventArgs) Handles tsbSaveChanges.Click
        m_SaveChanges = True
        ' Mono ends a modal dialog only when its DialogResult is set, not when it hides.
        DialogResult = Windows.Forms.DialogResult.OK
        Hide()
    End Sub
End Class
