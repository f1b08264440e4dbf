''' <summary>
''' Explorer tree of the recordings, with one root: the device folder REMOTE_DEVICE_PATH, whose
''' Favorites subfolder receives "save to favourites". New recordings are shown in bold until
''' selected.
''' </summary>
Public Class TreeViewExplorerMotionFile
    Inherits TreeViewExplorer

    Public Sub New()
        MyBase.New()
        ' Images 3 and 4 are the recording folders and files (ImageFolderIndex and ImageFileIndex
        ' set by the panels).
        ImageListExplorer.Images.Add(My.Resources.Folder)
        ImageListExplorer.Images.Add(My.Resources.Chrono)
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' The root is added once the owner has set Sorted and the file filter, and once the main
        ' form has created the folders; AddRoot turns sorting off again.
        If Nodes.Count = 0 Then AddRoot(IO.Path.GetFileName(GlobalDefinition.REMOTE_DEVICE_PATH), GlobalDefinition.REMOTE_DEVICE_PATH)
    End Sub

    Private Sub Me_FileAdded(sender As Object, path As String, node As TreeNode) Handles Me.FileAdded
        If Ra1File_v2.GetFlagNewValue(path) Then SetFontStyle(path, FontStyle.Bold)
    End Sub

End Class
