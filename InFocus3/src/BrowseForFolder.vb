''' <summary>
''' The folder picker the options, Trackview and server setup forms use: shows a folder dialog with the
''' description and gives the chosen folder in Path.
''' </summary>
Public Class BrowseForFolder
    <Flags()> Public Enum Styles
        RestrictToFilesystem = &H1
    End Enum

    Public Property Description() As String = ""
    Public Property Style() As Styles
    Public Property Path() As String = ""

    Public Function ShowDialog() As DialogResult
        Using dlg As New FolderBrowserDialog()
            dlg.Description = Description
            dlg.SelectedPath = Path
            ShowDialog = dlg.ShowDialog()
            If ShowDialog = DialogResult.OK Then Path = dlg.SelectedPath
        End Using
    End Function
End Class
