Imports System.Drawing
Imports System.Windows.Forms

''' <summary>   Tool strip button for selecting a map. </summary>
Public Class ToolStripButtonExplorerMap
    Inherits ToolStripButtonExplorer

#Region "Property(ies), Field(s) & Event(s)"
    ''' <summary>   Minimum distance between the map eyes position and the camera eyes position; if less than this value, camera's target is set equal to eyes position. </summary>
    Private Const MAP_FIND_CLOSER_DISTANCE As Integer = 1000

    ''' <summary>   Selected file backing field. </summary>
    Private _selectedFile As MapFile = Nothing

    ''' <summary>   Gives the selected map file. </summary>
    ''' <value> The selected map file. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.Xml.Serialization.XmlIgnore()> _
    Public Property SelectedFile As MapFile
        Get
            Return _selectedFile
        End Get
        Set(ByVal value As MapFile)
            Dim changed As Boolean = value IsNot Nothing AndAlso (_selectedFile Is Nothing OrElse Not _selectedFile.Path.PathEquals(value.Path))
            _selectedFile = value
            ' Item tags hold file paths, and the search descends into sub-folder menus. Nothing
            ' selects the "None" item rather than clearing the selection.
            SelectedItem = If(value IsNot Nothing, FindItem(DropDown, value.Path, True), _toolStripItemMapNone)
            ' The item handler above already sees the new path, so a different map is announced
            ' here, with the caller's instance.
            If changed Then SelectedFileInternal = value
        End Set
    End Property

    ''' <summary>   Sets the selected map file and raises the change event. </summary>
    ''' <value> The selected map file. </value>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.Xml.Serialization.XmlIgnore()> _
    Private WriteOnly Property SelectedFileInternal As MapFile
        Set(ByVal value As MapFile)
            _selectedFile = value
            ' This is the only place SelectedMapChanged is raised; the public SelectedFile setter
            ' raises it through here for a different map, and through the SelectedItemChanged
            ' handler for Nothing.
            RaiseEvent SelectedMapChanged(Me, value)
        End Set
    End Property

    ''' <summary>   Event raised when the selected file changes. </summary>
    Public Event SelectedMapChanged(ByVal sender As Object, ByVal value As MapFile)

#End Region

#Region "Explorer"

    ''' <summary>   Constructor applying default text, tooltip and file filter. </summary>
    Public Sub New()
        Text = ResourceManager.GetText("map", "map_selection")
        ToolTipText = ResourceManager.GetText("map", "map_selection_tip")
        FileFilter = "*.map"
        ShowFileExtension = False
        ' Field initialisers have already run at this point, so the "None" item exists even though
        ' it is declared further down.
        _toolStripItemMapNone.Name = String.Empty
        _toolStripItemMapNone.Text = ResourceManager.GetText("map", "map_none")
        _toolStripItemMapNone.ImageScaling = ToolStripItemImageScaling.None
    End Sub

    ''' <summary>   Updates the item appearance when a change is made to the Parent property of the ToolStripItem. </summary>
    ''' <param name="oldParent">    The old parent. </param>
    ''' <param name="newParent">    The new parent. </param>
    Protected Overrides Sub OnParentChanged(ByVal oldParent As System.Windows.Forms.ToolStrip, ByVal newParent As System.Windows.Forms.ToolStrip)
        MyBase.OnParentChanged(oldParent, newParent)
        Me.Image = My.Resources.Map
        Me.ImageTransparentColor = Color.Magenta
        Me.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
    End Sub

    ''' <summary>   "Map: None" item. </summary>
    Private _toolStripItemMapNone As New ToolStripMenuItem

    ''' <summary>   Separator between none and other item. </summary>
    Private _toolStripItemSeparator As New ToolStripSeparator

    ''' <summary>   Tool strip button before update. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="dropDown">     Drop down. </param>
    Private Sub ToolStripButtonExplorer_BeforeUpdate(ByVal sender As Object, ByVal dropDown As System.Windows.Forms.ToolStripDropDown) Handles Me.BeforeUpdate
        ' Sub-folder menus are refreshed too, but only the top-level menu carries the special
        ' items.
        If dropDown IsNot Me.DropDown Then Exit Sub
        'Remove special buttons
        If dropDown.Items.Count > 1 AndAlso dropDown.Items.Item(1) Is _toolStripItemSeparator Then dropDown.Items.RemoveAt(1)
        If dropDown.Items.Count > 0 AndAlso dropDown.Items.Item(0) Is _toolStripItemMapNone Then dropDown.Items.RemoveAt(0)
    End Sub

    ''' <summary>   Tool strip button explorer map after update. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="dropDown">     Drop down. </param>
    Private Sub ToolStripButtonExplorer_AfterUpdate(ByVal sender As Object, ByVal dropDown As System.Windows.Forms.ToolStripDropDown) Handles Me.AfterUpdate
        If dropDown IsNot Me.DropDown Then Exit Sub
        'Add Special buttons
        If dropDown.Items.Count > 0 AndAlso dropDown.Items.Item(0) IsNot _toolStripItemMapNone Then dropDown.Items.Insert(0, _toolStripItemMapNone)
        ' The separator is added only when at least one map follows the "None" item.
        If dropDown.Items.Count > 1 AndAlso dropDown.Items.Item(1) IsNot _toolStripItemSeparator Then dropDown.Items.Insert(1, _toolStripItemSeparator)
    End Sub

#End Region

#Region "SelectedFile & SelectedItem"
    ''' <summary>   Tool strip button explorer map selected item changed. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="item">     The item. </param>
    Private Sub ToolStripButtonExplorer_SelectedItemChanged(ByVal sender As Object, ByVal item As System.Windows.Forms.ToolStripMenuItem) Handles Me.SelectedItemChanged
        ' A cleared selection and the "None" item both clear the file, but they show different
        ' button text.
        If item Is Nothing Then
            SelectedFileInternal = Nothing
            Text = ResourceManager.GetText("map", "map_selection")
            ToolTipText = ResourceManager.GetText("map", "map_selection_tip")
        ElseIf item Is _toolStripItemMapNone Then
            SelectedFileInternal = Nothing
            Text = _toolStripItemMapNone.Text
            ToolTipText = ResourceManager.GetText("map", "map_selection_tip")
        Else
            Dim selectedFilePath As String = GetFullPath(item)
            ' The file is reloaded and the event raised only when the path differs, so
            ' re-selecting the same file does nothing.
            If SelectedFile Is Nothing Then
                SelectedFileInternal = New MapFile(selectedFilePath)
            ElseIf Not SelectedFile.Path.PathEquals(selectedFilePath) Then
                SelectedFileInternal = New MapFile(selectedFilePath)
            End If
            Text = SelectedItem.Text
            ToolTipText = GetFullText(SelectedItem)
        End If
    End Sub

#End Region

#Region "FileSystemWatcher"
    ''' <summary>   File system element moved. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="oldPath">      Full pathname of the old file. </param>
    ''' <param name="newPath">      Full pathname of the new file. </param>
    Private Sub ToolStripButtonExplorer_FileSystemElementMoved(ByVal sender As Object, ByVal oldPath As String, ByVal newPath As String) Handles Me.FileSystemElementMoved
        If SelectedFile Is Nothing Then Exit Sub
        If SelectedFile.Path.PathContains(oldPath) Then
            'Update path
            SelectedFile.Path = SelectedFile.Path.ReplaceCaseInsensitive(oldPath, newPath)

            'Update item
            Dim itemChanged As ToolStripMenuItem = FindItem(DropDown, SelectedFile.Path, True)
            If itemChanged IsNot Nothing Then
                ' The item is checked directly, without going through SelectedItem, so
                ' SelectedItemChanged is not raised.
                itemChanged.Checked = True
                Text = itemChanged.Text
                ToolTipText = GetFullText(itemChanged)
            End If
        End If
    End Sub

    ''' <summary>   File system element removed. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="path">         Full pathname of the file. </param>
    Private Sub ToolStripButtonExplorer_FileSystemElementRemoved(ByVal sender As Object, ByVal path As String) Handles Me.FileSystemElementRemoved
        If SelectedFile Is Nothing Then Exit Sub
        If SelectedFile.Path.PathContains(path) Then
            ' Going through SelectedFile selects the "None" item, which raises SelectedMapChanged
            ' with Nothing.
            SelectedFile = Nothing
        End If
    End Sub

    ''' <summary>   File system file modified. </summary>
    ''' <param name="sender">       Source of the event. </param>
    ''' <param name="path">         Full pathname of the file. </param>
    Private Sub ToolStripButtonExplorer_FileSystemFileModified(ByVal sender As Object, ByVal path As String) Handles Me.FileSystemFileModified
        If SelectedFile Is Nothing Then Exit Sub
        If SelectedFile.Path.PathEquals(path) Then
            Dim newSelectedFile As MapFile = New MapFile(path)
            ' The map is re-read from disk, and the event fires only when the new content is not
            ' equal to the current MapFile.
            If Not SelectedFile.Equals(newSelectedFile) Then
                SelectedFileInternal = newSelectedFile
            End If
        End If
    End Sub
#End Region

End Class
