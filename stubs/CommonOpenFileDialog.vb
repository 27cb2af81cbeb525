' Stand-in for the Windows API Code Pack's CommonOpenFileDialog (Microsoft.WindowsAPICodePack.Dialogs),
' which NuGet does not serve and which needs the Windows shell. It picks a folder with the
' WinForms FolderBrowserDialog and offers only the members the program calls.
Namespace Global.Microsoft.WindowsAPICodePack.Dialogs

    Public Enum CommonFileDialogResult
        None
        Ok
        Cancel
    End Enum

    Public Class CommonOpenFileDialog

        Public Property IsFolderPicker As Boolean
        Public Property Title As String
        Public Property FileName As String

        Public Function ShowDialog() As CommonFileDialogResult
            Using dialog As New System.Windows.Forms.FolderBrowserDialog()
                dialog.Description = Title
                If dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                    Return CommonFileDialogResult.Cancel
                End If
                FileName = dialog.SelectedPath
                Return CommonFileDialogResult.Ok
            End Using
        End Function

    End Class

End Namespace
