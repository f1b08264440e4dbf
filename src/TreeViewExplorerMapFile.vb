''' <summary>
''' Explorer tree of the map files, with one root: RootDirectory.
''' </summary>
Public Class TreeViewExplorerMapFile
    Inherits TreeViewExplorer

    Private _rootDirectory As String = String.Empty

    ''' <summary>
    ''' Gets or sets the folder shown as the only root, named after the folder.
    ''' </summary>
    <ComponentModel.Category("Data"), _
    ComponentModel.Description("Répertoire racine."), _
    ComponentModel.DefaultValue(GetType(String), "")> _
    Public Property RootDirectory As String
        Get
            Return _rootDirectory
        End Get
        Set(value As String)
            _rootDirectory = value
            Clear()
            If Not String.IsNullOrEmpty(value) Then AddRoot(IO.Path.GetFileName(value), value)
        End Set
    End Property

End Class
