' Shows folders and files on disk as a WinForms tree under root nodes that callers add by path,
' and performs rename, delete, new-folder and drag-move operations on them. Each root node's Name
' holds its full path and each child's Name holds one path segment, so GetFullPath rebuilds a path
' by joining names up the parent chain, and FindNode finds a node by walking path prefixes down
' from the roots. UpdateItems brings a directory's child nodes in line with the disk: it drops
' vanished entries, inserts new folders ahead of files, and recurses into every folder. Menu and
' keyboard actions change the disk and then notify FileSystemInternalMonitor.Monitor1, whose
' events are subscribed in the constructor and run the Element_ handlers that re-sync the affected
' parent folders. A node counts as a file only when its ImageIndex equals ImageFileIndex; any
' other node is treated as a folder.
Option Compare Text

Imports System.IO
Imports Matrix
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.ComponentModel

<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class TreeViewExplorer
    Inherits TreeViewFlickerLess

    #Region "Event"

    ''' <summary>
    ''' Raised only from AfterSelect, when a file node becomes selected and is not already the
    ''' stored file node. The SelectedFile setter stores the found node before selecting it, so
    ''' AfterSelect sees them as equal and does not raise this event for a programmatic selection.
    ''' </summary>
    Public Event SelectedFileChanged(sender As Object, path As String)
    ''' <summary>
    ''' Raised by UpdateItems for each file node it inserts, which includes the first fill after
    ''' AddRoot and every later refresh that finds a new file. The path is the one
    ''' Directory.GetFiles returned.
    ''' </summary>
    Public Event FileAdded(sender As Object, path As String, node As TreeNode)
    ''' <summary>
    ''' This event and the removed and moved events below are raised after the matching Element_
    ''' handler has re-synced the tree, so subscribers already see the updated nodes.
    ''' </summary>
    Public Event FileSystemElementCreated(sender As Object, path As String)
    Public Event FileSystemElementRemoved(sender As Object, path As String)
    Public Event FileSystemElementMoved(sender As Object, oldPath As String, newPath As String)
    Public Event FileSystemFileModified(sender As Object, path As String)
    ''' <summary>
    ''' Raised by both delete menu handlers right after the delete call returns without error, and
    ''' before Monitor1 is notified.
    ''' </summary>
    Public Event ElementRemoved(sender As Object, path As String)

    #End Region

    #Region "Property"

    ''' <summary>
    ''' Read only by the AddRoot overload without an image index, so changing it affects later roots
    ''' only.
    ''' </summary>
    Private _imageRootIndex As Integer = 0
    Private _imageFolderIndex As Integer = 1
    ''' <summary>
    ''' Doubles as the marker for file nodes. If it is changed after nodes exist, the existing file
    ''' nodes are treated as folders; the next UpdateItems then removes them as unknown folders and
    ''' inserts fresh file nodes with the new index.
    ''' </summary>
    Private _imageFileIndex As Integer = 2
    ''' <summary>
    ''' Passed as the search pattern to Directory.GetFiles. Folders are never filtered.
    ''' </summary>
    Private _fileFilter As String = "*.*"
    ''' <summary>
    ''' The last file node that was selected. It can still point to a node after a refresh or Clear
    ''' has removed it, which the SelectedFile getter detects through the node's TreeView property.
    ''' </summary>
    Private _selectedFileNode As TreeNode = Nothing
    ''' <summary>
    ''' The node the menu handlers act on. It is set by a right click on a node and by any key press
    ''' while a node is selected; a left click does not change it.
    ''' </summary>
    Private _handledNode As TreeNode = Nothing

    ''' <summary>
    ''' Get or set the index of the root nodes image.
    ''' </summary>
    <Category("Appearance"), _
    Description("Index de l'image du noeux racine."), _
    DefaultValue(GetType(Integer), "0")> _
    Public Property ImageRootIndex As Integer
        Get
            Return _imageRootIndex
        End Get
        Set(value As Integer)
            ' Existing root nodes keep their image; only roots added later through AddRoot(text,
            ' path) use the new value.
            _imageRootIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set the index of the folder nodes image.
    ''' </summary>
    <Category("Appearance"), _
    Description("Index de l'image du noeux dossier."), _
    DefaultValue(GetType(Integer), "1")> _
    Public Property ImageFolderIndex As Integer
        Get
            Return _imageFolderIndex
        End Get
        Set(value As Integer)
            ' Used only when UpdateItems creates folder nodes, so existing folder nodes keep their
            ' old index.
            _imageFolderIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Get or set the index of the file nodes image.
    ''' </summary>
    <Category("Appearance"), _
    Description("Index de l'image du noeux fichier."), _
    DefaultValue(GetType(Integer), "2")> _
    Public Property ImageFileIndex As Integer
        Get
            Return _imageFileIndex
        End Get
        Set(value As Integer)
            _imageFileIndex = value
        End Set
    End Property
    
    ''' <summary>
    ''' Get or set the extensions of files to be shown.
    ''' </summary>
    <Category("Behavior"), _
    Description("Filtage des extensions de fichier."), _
    DefaultValue(GetType(String), "*.*")> _
    Public Property FileFilter As String
        Get
            Return _fileFilter
        End Get
        Set(value As String)
            ' Setting the filter refreshes every root at once. Nodes for files that no longer
            ' match are removed, and newly matching files are inserted and raise FileAdded.
            _fileFilter = value
            UpdateItems()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets currently selected file.
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedFile As String
        Get
            ' Returns an empty string when no file is selected, or when a refresh removed its node.
            If _selectedFileNode IsNot Nothing AndAlso _selectedFileNode.TreeView Is Nothing Then Return String.Empty
            Return GetFullPath(_selectedFileNode)
        End Get
        Set(value As String)
            ' Assigning the path that is already selected does nothing, so the selection and its
            ' events are not triggered again.
            If StringExtension.PathEquals(SelectedFile, value) Then Return
            ' Any node whose full path matches can be found here, including a folder or root node,
            ' not only a file node.
            _selectedFileNode = FindNode(Me.Nodes, value, True)
            If (_selectedFileNode IsNot Nothing) Then
                Me.SelectedNode = _selectedFileNode
            Else
                ' When the path is not in the tree, a highlighted file row moves up to its folder.
                ' Because _selectedFileNode is now Nothing, the getter then returns an empty
                ' string.
                If (IsFileNode(SelectedNode)) Then
                    SelectedNode = SelectedNode.Parent
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears tree view by removing all nodes.
    ''' </summary>
    Public Sub Clear()
        ' The stored selected and handled nodes are not reset. Since the removed nodes no longer
        ' belong to a tree, SelectedFile then returns an empty string.
        Me.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' Adds a root node to the tree view.
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Public Function AddRoot(text As String, path As String) As TreeNode
        Return AddRoot(text, path, Me.ImageRootIndex)
    End Function

    ''' <summary>
    ''' Adds a root node to the tree view with an image.
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="path"></param>
    ''' <param name="imageIndex"></param>
    ''' <returns></returns>
    Public Function AddRoot(text As String, path As String, imageIndex As Integer) As TreeNode
        Dim rootNode As New TreeNode
        Try
            ' Root text is 1.2 times the control's font size and drawn bold italic; for example, a
            ' 9 pt control font gives 10.8 pt roots. The font is built when the root is added, so
            ' later font changes on the control do not restyle existing roots.
            rootNode.NodeFont = New Font(Me.Font.Name, Me.Font.Size * 1.2F, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point, 0)
            ' The full path goes into Name. GetFullPath stops at a node without a parent and
            ' returns this Name, so it anchors every path below this root.
            rootNode.Name = path
            rootNode.Text = text
            rootNode.ImageIndex = imageIndex
            rootNode.SelectedImageIndex = rootNode.ImageIndex
            rootNode.ContextMenuStrip = ContextMenuStripRoot
            Me.BeginUpdate()
            ' Sorting is turned off so that the index-based inserts in UpdateItems keep folders
            ' before files in their own sorted order.
            Me.Sorted = False
            Me.Nodes.Add(rootNode)
            ' If the path is not an existing directory, UpdateItems returns at once and the root
            ' is shown with no children.
            UpdateItems(rootNode)
            Me.EndUpdate()
        Catch ex As Exception
            ' The node is returned even after an exception, so a caller can receive a node that
            ' was never added to the tree.
            Trace.WriteLine("TreeViewExplorer - AddRoot Exception : " & ex.Message)
        End Try
        Return rootNode
    End Function

    ''' <summary>
    ''' Adds a separator (gadget)
    ''' </summary>
    Public Sub AddSeparator()
        ' The separator is a root-level node. The DrawNode handler draws it through DrawSeparator
        ' instead of the default drawing.
        Me.Nodes.Add(New TreeNodeSeparator)
    End Sub

    ''' <summary>
    ''' Sets an image index of a node.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="imageIndex"></param>
    ''' <returns></returns>
    Public Function SetImageIndex(path As String, imageIndex As Integer) As Boolean
        If (path Is Nothing) Then Return False

        Dim node As TreeNode = FindNode(Me.Nodes, path, True)

        If (node Is Nothing) Then Return False
        ' Setting a file node to any index other than ImageFileIndex also turns it into a folder
        ' for IsFileNode, UpdateItems, GetFolders, GetFiles and DragOver.
        node.ImageIndex = imageIndex
        node.SelectedImageIndex = node.ImageIndex
        Return True
    End Function

    ''' <summary>
    ''' Sets node font.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="font"></param>
    ''' <returns></returns>
    Public Function SetFont(path As String, font As Font) As Boolean
        Dim node As TreeNode = FindNode(Me.Nodes, path, True)
        If node IsNot Nothing Then
            ' Passing Nothing makes the node use the tree's own font again.
            node.NodeFont = font
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SetFontStyle(path As String, fontStyle As System.Drawing.FontStyle) As Boolean
        Dim node As TreeNode = FindNode(Me.Nodes, path, True)
        If node IsNot Nothing Then
            ' Only the style changes. Family and size come from the control's current font.
            node.NodeFont = New Font(Me.Font.FontFamily, Me.Font.Size, fontStyle)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gets max greater width of visible nodes.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFullWidth() As Integer
        ' Only root nodes and the children of expanded nodes are measured, because collapsed
        ' branches are not drawn. For example, a widest right edge of 180 with a 17 px scroll bar
        ' gives 180 + 17 + 8 = 205.
        Dim maxWidth As Integer = 0
        Dim displayNodes As List(Of TreeNode) = GetDisplayNodes(MyBase.Nodes)
        For Each node As TreeNode In displayNodes
            maxWidth = Math.Max(maxWidth, node.Bounds.Right)
        Next
        maxWidth = maxWidth + SystemInformation.VerticalScrollBarWidth
        Return maxWidth + 8
    End Function

    ''' <summary>
    ''' Gets the full path of all root nodes.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRootsPath() As List(Of String)
        Dim pathList As New List(Of String)
        ' Every root-level node adds one entry, including separators, because they are added to
        ' the same collection.
        For Each rootNode As TreeNode In Me.Nodes
            pathList.Add(GetFullPath(rootNode))
        Next
        Return pathList
    End Function

    ''' <summary>
    ''' Gets all nodes path of folder in a Path.
    ''' </summary>
    ''' <param name="parentPath"></param>
    ''' <returns></returns>
    Public Function GetFolders(parentPath As String) As List(Of String)
        Dim foldersPathList As New List(Of String)
        Dim parentNode As TreeNode = FindNode(Me.Nodes, parentPath, True)
        ' An unknown path gives an empty list. The list comes from nodes already loaded in the
        ' tree, not from the disk, and does not include the parent itself; each folder comes
        ' before its subfolders.
        If (parentNode IsNot Nothing) Then
            GetFolders(parentNode.Nodes, foldersPathList)
        End If
        Return foldersPathList
    End Function

    ''' <summary>
    ''' Gets all node path files in a Path.
    ''' </summary>
    ''' <param name="parentPath"></param>
    ''' <returns></returns>
    Public Function GetFiles(parentPath As String) As List(Of String)
        Dim filesPathList As New List(Of String)
        Dim parentNode As TreeNode = FindNode(Me.Nodes, parentPath, True)
        ' Also resets the font of every file node it visits to the control font (see the protected
        ' GetFiles).
        If (parentNode IsNot Nothing) Then
            GetFiles(parentNode.Nodes, filesPathList)
        End If
        Return filesPathList
    End Function

    ''' <summary>
    '''  Draws the tree node.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TreeViewExplorer_DrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles Me.DrawNode
        ' The constructor sets DrawMode to OwnerDrawAll, so this handler runs for every node,
        ' separators included.
        If TypeOf e.Node Is TreeNodeSeparator Then
            CType(e.Node, TreeNodeSeparator).DrawSeparator(e.Graphics)
        Else
            ' Mono's default drawing writes a selected node in the highlight text colour without
            ' the highlight behind it (white on white): the row is filled first.
            If (e.State And TreeNodeStates.Selected) <> 0 Then e.Graphics.FillRectangle(If(Me.Focused, SystemBrushes.Highlight, SystemBrushes.Control), e.Bounds)
            ' The framework then draws the image and text on top of the row filled above.
            e.DrawDefault = True
        End If
    End Sub

#End Region

#Region "Event handler"

    Private Sub TreeViewExplorer_MouseEnter(sender As Object, e As System.EventArgs) Handles Me.MouseEnter
        ' Focus follows the pointer. Entering the control takes keyboard focus, which also
        ' switches the selected row to the Highlight fill drawn in DrawNode.
        Me.Focus()
    End Sub

    Private Sub TreeViewExplorer_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles MyBase.AfterSelect
        Try
            If IsFileNode(e.Node) Then

                Me.BeginUpdate()
                ' Selecting a file resets its font to the control font, which removes any emphasis
                ' set earlier through SetFont or SetFontStyle.
                e.Node.NodeFont = Me.Font
                Me.EndUpdate()

                ' Selecting a folder leaves the stored file node alone, so SelectedFile keeps
                ' returning the last file while a folder is highlighted.
                If (_selectedFileNode IsNot e.Node) Then
                    _selectedFileNode = e.Node
                    RaiseEvent SelectedFileChanged(Me, GetFullPath(_selectedFileNode))
                End If

            End If
        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - Me_AfterSelect, " & ex.Message)
        End Try
    End Sub

    Private Sub TreeViewExplorer_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles MyBase.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Only the right button records the node. The context menus attached to each node act
            ' on _handledNode, not on the selection.
            _handledNode = e.Node
        End If
    End Sub

    Private Sub TreeViewExplorer_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Try

            If (SelectedNode Is Nothing) Then Return
            ' Any key press retargets the menu handlers to the selected node, so F2 and Delete act
            ' on what is highlighted.
            _handledNode = Me.SelectedNode
            Dim selectedPath As String = GetFullPath(_handledNode)

            Select Case e.KeyCode
                Case Keys.F5
                    ' F5 re-reads every root from the disk.
                    UpdateItems()
                    Return
                Case Keys.F2
                    ' F2 chooses the file or folder handler by what exists on the disk, not by the
                    ' node's image. If neither exists, nothing happens.
                    If File.Exists(selectedPath) Then
                        ToolStripMenuItemFileRename_Click(Me, Nothing)
                        Return
                    ElseIf Directory.Exists(selectedPath) Then
                        ToolStripMenuItemFolderRename_Click(Me, Nothing)
                        Return
                    End If
                Case Keys.Delete
                    ' The Delete key uses the same checks as F2, and the chosen handler still asks
                    ' for confirmation.
                    If (File.Exists(selectedPath)) Then
                        ToolStripMenuItemFileDelete_Click(Me, Nothing)
                    ElseIf (Directory.Exists(selectedPath)) Then
                        ToolStripMenuItemFolderDelete_Click(Me, Nothing)
                    End If
            End Select

        Catch ex As Exception

        End Try
    End Sub

    Public Sub Me_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles MyBase.ItemDrag
        Try
            ' Root nodes cannot be dragged. The TreeNode object itself is the drag data, which
            ' DragEnter, DragOver and DragDrop look up by its type name.
            If (CType(e.Item, TreeNode).Level = 0) Then Return
            ' AllowDrop is switched on only when a drag starts inside the control, so drops are
            ' accepted only from then on.
            Me.AllowDrop = True
            DoDragDrop(e.Item, DragDropEffects.Move)
        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - ItemDrag, " & ex.Message)
        End Try
    End Sub

    Public Sub Me_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        Try
            ' Only drag data that carries a TreeNode gets the Move effect; any other data is
            ' refused.
            If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - DragEnter, " & ex.Message)
        End Try
    End Sub

    Public Sub Me_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver
        Try
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return

            Dim dragNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            Dim clientPoint As Point = Me.PointToClient(New Point(e.X, e.Y))
            Dim targetNode As TreeNode = Me.GetNodeAt(clientPoint)
            Dim autoScrollNode As TreeNode

            If targetNode Is Nothing Then Return

            ' Auto-scroll zones: with an ItemHeight of 18, the top band is Y ≤ 9. With a client
            ' height of 300 and a font height of 13 (13 \ 2 = 6), the bottom band is Y ≥ 294.
            If clientPoint.Y <= Me.ItemHeight \ 2 Then
                ' Must scroll up.
                autoScrollNode = targetNode.PrevVisibleNode
            Else
                ' Must scroll down.
                If clientPoint.Y >= Me.ClientSize.Height - Me.Font.Height \ 2 Then
                    autoScrollNode = targetNode.NextVisibleNode
                Else
                    autoScrollNode = Nothing
                End If
            End If

            ' TimerScroll limits scrolling to one step per interval. The Tick handler only turns
            ' the timer off, which allows the next step.
            If autoScrollNode IsNot Nothing And Not TimerScroll.Enabled Then
                autoScrollNode.EnsureVisible()
                TimerScroll.Enabled = True
            End If

            If targetNode Is Nothing Then
                e.Effect = DragDropEffects.None
                Return
            End If

            ' Dropping on the current parent would move the element to the same place, so it is
            ' refused.
            If dragNode.Parent Is targetNode Then
                e.Effect = DragDropEffects.None
                Return
            End If

            ' Moves are allowed only within the same root, so an element never leaves the
            ' directory tree it was listed under.
            If GetRootNode(targetNode) IsNot GetRootNode(dragNode) Then
                e.Effect = DragDropEffects.None
                Return
            End If

            ' File nodes cannot be drop targets. The check reads ImageIndex directly, just as
            ' IsFileNode does.
            If targetNode.ImageIndex = Me.ImageFileIndex Then
                e.Effect = DragDropEffects.None
                Return
            End If

            If (Not Me Is targetNode) Then
                ' Walking up from the target and reaching the dragged node means the target lies
                ' inside the dragged folder. Moving a folder into its own subtree is refused.
                Dim testNode As TreeNode = targetNode
                While (testNode IsNot Nothing)
                    If (testNode Is dragNode) Then
                        e.Effect = DragDropEffects.None
                        Return
                    End If
                    testNode = testNode.Parent
                End While
            End If

            e.Effect = DragDropEffects.Move

        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - DragOver, " & ex.Message)
            ' Any exception while checking refuses the drop.
            e.Effect = DragDropEffects.None
        End Try
        
    End Sub

    Public Sub Me_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragDrop
        Try
            If Not e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then Return

            Dim dragNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            Dim targetNode As TreeNode = Me.GetNodeAt(Me.PointToClient(New Point(e.X, e.Y)))

            If Not (dragNode Is Nothing Or targetNode Is Nothing) Then
                Dim dragPath As String = GetFullPath(dragNode)

                ' For a file node, dragPath ends with the full file name, extension included,
                ' because Name holds the whole file name while Text drops the extension. That name
                ' is kept under the target folder.
                Dim targetPath As String = Path.Combine(GetFullPath(targetNode), Path.GetFileName(dragPath))

                ' A temporary child gives the target something to expand; it is removed right
                ' away, and the target stays expanded for the element that arrives.
                Dim node As New TreeNode
                targetNode.Nodes.Add(node)
                targetNode.Expand()
                node.Remove()

                Try
                    If (File.Exists(dragPath)) Then
                        If (File.Exists(targetPath)) Then
                            ' Utils.FileAutoRename supplies the other path, whose name is offered
                            ' in the question. Answering No cancels the whole move.
                            targetPath = Utils.FileAutoRename(targetPath)
                            If (MessageBox.Show(Me, ResourceManager.GetText("file_system", "file_already_exits_info") & vbCrLf & ResourceManager.GetText("file_system", "file_rename_question", Path.GetFileNameWithoutExtension(targetPath)), ResourceManager.GetText("file_system", "move_file"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No) Then Return
                        End If
                        File.Move(dragPath, targetPath)
                        ' The tree is not changed here; nodes change only when a refresh or the
                        ' Moved handler of this class runs.
                        FileSystemInternalMonitor.Monitor1.ElementMoved(dragPath, targetPath)
                    End If
                Catch
                    MessageBox.Show(Me, ResourceManager.GetText("file_system", "move_file_error_info", dragNode.Text), ResourceManager.GetText("file_system", "move_file"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try

                Try
                    ' After a file has moved, dragPath no longer exists, so this branch runs only
                    ' for dragged folders.
                    If (Directory.Exists(dragPath)) Then
                        If (Directory.Exists(targetPath)) Then
                            targetPath = Utils.FileAutoRename(targetPath)
                            If (MessageBox.Show(Me, ResourceManager.GetText("file_system", "folder_already_exits_info") & vbCrLf & ResourceManager.GetText("file_system", "folder_rename_question", Path.GetFileNameWithoutExtension(targetPath)), ResourceManager.GetText("file_system", "move_folder"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No) Then Return
                        End If
                        Directory.Move(dragPath, targetPath)
                        FileSystemInternalMonitor.Monitor1.ElementMoved(dragPath, targetPath)
                    End If
                Catch
                    MessageBox.Show(Me, ResourceManager.GetText("file_system", "move_folder_error_info", dragNode.Text), ResourceManager.GetText("file_system", "move_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try

            End If
        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - DragDrop, " & ex.Message)
        End Try
    End Sub

    Private Sub ToolStripMenuItemNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFolderNewFolder.Click, ToolStripMenuItemRootNewFolder.Click
        Try

            If (_handledNode Is Nothing) Then Return
            ' The parent is expanded so the new folder shows once its node is added.
            _handledNode.Expand()
            Dim parentPath As String = GetFullPath(_handledNode)
            Dim targetPath As String
            Dim targetFolder As String
            Dim folder As String

            ' The loop keeps asking until the typed name does not exist on the disk, showing an
            ' error each time. Cancel leaves without creating anything.
            Do
                ' The default name comes from the resources, and FileAutoRename turns it into a
                ' free path that is offered in the dialog.
                targetPath = Path.Combine(parentPath, ResourceManager.GetText("file_system", "new_folder_default_name"))
                targetPath = Utils.FileAutoRename(targetPath)
                targetFolder = Path.GetFileName(targetPath)

                folder = targetFolder
                If (DialogExplorerCreateNew.ShowDialog(Me, ResourceManager.GetText("file_system", "create_folder"), folder) <> Windows.Forms.DialogResult.OK) Then Return
                ' The directory part is the parent's path, so only the name typed in the dialog
                ' changes.
                targetPath = Path.Combine(Path.GetDirectoryName(targetPath), folder)
                If (Not Directory.Exists(targetPath)) Then Exit Do

                MessageBox.Show(Me, ResourceManager.GetText("file_system", "create_folder_error_info", folder) & vbCrLf & ResourceManager.GetText("file_system", "folder_already_exits_info"), ResourceManager.GetText("file_system", "create_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Loop

            Try
                Directory.CreateDirectory(targetPath)
                ' Nothing is added to the tree here. The node appears once the parent folder is
                ' re-synced.
                FileSystemInternalMonitor.Monitor1.ElementCreated(targetPath)
            Catch
                MessageBox.Show(Me, ResourceManager.GetText("file_system", "create_folder_error_info", folder), ResourceManager.GetText("file_system", "create_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception

            Trace.WriteLine("TreeViewExplorer - ItemNewFolder Exception, " & ex.Message)

        End Try
    End Sub

    Private Sub ToolStripMenuItemFolderRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFolderRename.Click
        Try

            If (_handledNode Is Nothing) Then Return
            ' Root nodes cannot be renamed; the Parent and Level checks both reject them.
            If (_handledNode.Parent Is Nothing) Then Return
            If (_handledNode.Level = 0) Then Return
            Dim sourcePath As String = GetFullPath(_handledNode)
            Dim targetPath As String
            Dim targetNode As TreeNode
            Dim targetFolder As String = Path.GetFileName(sourcePath)
            Dim folder As String

            Do

                folder = targetFolder
                If (DialogExplorerCreateNew.ShowDialog(Me, ResourceManager.GetText("file_system", "rename_folder"), folder) <> Windows.Forms.DialogResult.OK) Then Return
                targetPath = Path.Combine(Path.GetDirectoryName(sourcePath), folder)
                ' The name is checked against the sibling nodes. Keeping the current name finds
                ' the renamed node itself, which also ends the loop.
                targetNode = FindNode(_handledNode.Parent.Nodes, targetPath, True)
                If ((targetNode Is Nothing) Or (targetNode Is _handledNode)) Then Exit Do

                MessageBox.Show(Me, ResourceManager.GetText("file_system", "rename_folder_error_info", folder) & vbCrLf & ResourceManager.GetText("file_system", "folder_already_exits_info"), ResourceManager.GetText("file_system", "rename_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Loop

            Try
                ' Microsoft.VisualBasic's Rename handles both files and folders. If it throws, an
                ' error is shown and Monitor1 is not notified.
                Rename(sourcePath, targetPath)
                FileSystemInternalMonitor.Monitor1.ElementMoved(sourcePath, targetPath)
            Catch
                MessageBox.Show(Me, ResourceManager.GetText("file_system", "rename_folder_error_info", folder), ResourceManager.GetText("file_system", "rename_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception

            Trace.WriteLine("TreeViewExplorer - ItemFolderRename Exception, " & ex.Message)

        End Try
    End Sub

    Private Sub ToolStripMenuItemFileRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFileRename.Click
        Try
            If (_handledNode Is Nothing) Then Return
            If (_handledNode.Parent Is Nothing) Then Return
            If (_handledNode.Level = 0) Then Return
            Dim sourcePath As String = GetFullPath(_handledNode)
            Dim targetPath As String
            Dim targetNode As TreeNode
            Dim targetFile As String = Path.GetFileNameWithoutExtension(sourcePath)
            Dim fileName As String

            Do

                fileName = targetFile
                If (DialogExplorerCreateNew.ShowDialog(Me, ResourceManager.GetText("file_system", "rename_file"), fileName) <> Windows.Forms.DialogResult.OK) Then Return
                ' The original extension is always kept. The shown name left as it is keeps the
                ' whole name ("a.b" of "a.b.txt"), and ChangeExtension replaces any dot suffix
                ' that was typed: "v1.2" on "a.txt" becomes "v1.txt".
                targetPath = Path.Combine(Path.GetDirectoryName(sourcePath), If(fileName.Equals(targetFile), Path.GetFileName(sourcePath), Path.ChangeExtension(fileName, Path.GetExtension(sourcePath))))
                ' File node Names hold the full file name, so the full target path with its
                ' extension is searched among the siblings.
                targetNode = FindNode(_handledNode.Parent.Nodes, targetPath, True)
                If ((targetNode Is Nothing) Or (targetNode Is _handledNode)) Then Exit Do

                MessageBox.Show(Me, ResourceManager.GetText("file_system", "rename_file_error_info", fileName) & vbCrLf & ResourceManager.GetText("file_system", "file_already_exits_info"), ResourceManager.GetText("file_system", "rename_file"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Loop

            Try
                Rename(sourcePath, targetPath)
                FileSystemInternalMonitor.Monitor1.ElementMoved(sourcePath, targetPath)
            Catch
                MessageBox.Show(Me, ResourceManager.GetText("file_system", "rename_file_error_info", fileName), ResourceManager.GetText("file_system", "rename_file"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - ItemFileRename Exception, " & ex.Message)
        End Try
    End Sub

    Private Sub ToolStripMenuItemFolderDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFolderDelete.Click
        Try

            If (_handledNode Is Nothing) Then Return
            If (_handledNode.Parent Is Nothing) Then Return
            If (_handledNode.Level = 0) Then Return

            Dim elementPath As String = GetFullPath(_handledNode)
            ' Holding Shift removes FOF_ALLOWUNDO, which gives the "permanently" question with a
            ' warning icon. FOF_NOCONFIRMATION is set in both cases because this control asks for
            ' confirmation itself.
            Dim operationFlags As FileOperationFlags = If(My.Computer.Keyboard.ShiftKeyDown, FileOperationFlags.FOF_NOCONFIRMATION, (FileOperationFlags.FOF_NOCONFIRMATION Or FileOperationFlags.FOF_ALLOWUNDO))

            If MessageBox.Show(Me, If((operationFlags And FileOperationFlags.FOF_ALLOWUNDO) <> 0, ResourceManager.GetText("file_system", "delete_folder_question", _handledNode.Text), ResourceManager.GetText("file_system", "delete_folder_permanently_question", _handledNode.Text)), ResourceManager.GetText("file_system", "delete_folder"), MessageBoxButtons.YesNo, If((operationFlags And FileOperationFlags.FOF_ALLOWUNDO) = 0, MessageBoxIcon.Warning, MessageBoxIcon.Question)) = Windows.Forms.DialogResult.Yes Then
                Try
                    FileOperationAPIWrapper.Delete(elementPath, operationFlags)
                    ' ElementRemoved and the Monitor1 notice follow only a delete call that
                    ' returned without error.
                    RaiseEvent ElementRemoved(Me, elementPath)
                    FileSystemInternalMonitor.Monitor1.ElementRemoved(elementPath)
                Catch ex As Exception
                    MessageBox.Show(Me, ResourceManager.GetText("file_system", "delete_folder_error_info", _handledNode.Text), ResourceManager.GetText("file_system", "delete_folder"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - ToolStripMenuItemFolderDelete_Click Exception : " & ex.Message)
        End Try
    End Sub

    Private Sub ToolStripMenuItemFileDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFileDelete.Click
        Try

            If (_handledNode Is Nothing) Then Return
            If (_handledNode.Parent Is Nothing) Then Return
            If (_handledNode.Level = 0) Then Return

            Dim elementPath As String = GetFullPath(_handledNode)
            ' Same flag choice as the folder delete: Shift drops FOF_ALLOWUNDO, and confirmation
            ' is always this control's own message box.
            Dim operationFlags As FileOperationFlags = If(My.Computer.Keyboard.ShiftKeyDown, FileOperationFlags.FOF_NOCONFIRMATION, (FileOperationFlags.FOF_NOCONFIRMATION Or FileOperationFlags.FOF_ALLOWUNDO))

            If MessageBox.Show(Me, If((operationFlags And FileOperationFlags.FOF_ALLOWUNDO) <> 0, ResourceManager.GetText("file_system", "delete_file_question", _handledNode.Text), ResourceManager.GetText("file_system", "delete_file_permanently_question", _handledNode.Text)), ResourceManager.GetText("file_system", "delete_file"), MessageBoxButtons.YesNo, If((operationFlags And FileOperationFlags.FOF_ALLOWUNDO) = 0, MessageBoxIcon.Warning, MessageBoxIcon.Question)) = Windows.Forms.DialogResult.Yes Then
                Try
                    FileOperationAPIWrapper.Delete(elementPath, operationFlags)
                    RaiseEvent ElementRemoved(Me, elementPath)
                    FileSystemInternalMonitor.Monitor1.ElementRemoved(elementPath)
                Catch ex As Exception
                    MessageBox.Show(Me, ResourceManager.GetText("file_system", "delete_file_error_info", _handledNode.Text), ResourceManager.GetText("file_system", "delete_file"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

        Catch ex As Exception
            Trace.WriteLine("TreeViewExplorer - ToolStripMenuItemFileDelete_Click Exception : " & ex.Message)
        End Try
    End Sub

    Private Sub TimerScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerScroll.Tick
        ' Turning the timer off is its only effect; it allows DragOver to take the next
        ' auto-scroll step.
        Me.TimerScroll.Enabled = False
    End Sub

    Private Sub TimerUpdateContent_Tick(sender As System.Object, e As System.EventArgs) Handles TimerUpdateContent.Tick
        ' A full refresh of every root from the disk, which also picks up changes never reported
        ' through Monitor1.
        UpdateItems()
    End Sub

    Private Sub FileSystemMonitor1_Created(sender As Object, src As String)
        ' The tree is updated first, so handlers of the relayed event see the new nodes.
        Element_Created(src)
        RaiseEvent FileSystemElementCreated(Me, src)
    End Sub

    Private Sub FileSystemMonitor1_Removed(sender As Object, src As String)
        Element_Removed(src)
        RaiseEvent FileSystemElementRemoved(Me, src)
    End Sub

    Private Sub FileSystemMonitor1_Moved(sender As Object, src As String, dst As String)
        Element_Moved(src, dst)
        RaiseEvent FileSystemElementMoved(Me, src, dst)
    End Sub

    Private Sub FileSystemMonitor1_FileModified(sender As Object, src As String)
        ' A modified file does not change the structure of the tree, so only the event is passed
        ' on.
        RaiseEvent FileSystemFileModified(Me, src)
    End Sub

#End Region

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        DrawMode = TreeViewDrawMode.OwnerDrawAll
        ToolStripMenuItemRootNewFolder.Text = ResourceManager.GetText("menu", "new_folder")
        ToolStripMenuItemFileDelete.Text = ResourceManager.GetText("menu", "delete")
        ToolStripMenuItemFolderNewFolder.Text = ResourceManager.GetText("menu", "new_folder")
        ToolStripMenuItemFolderRename.Text = ResourceManager.GetText("menu", "rename")
        ToolStripMenuItemFileRename.Text = ResourceManager.GetText("menu", "rename")
        ToolStripMenuItemFolderDelete.Text = ResourceManager.GetText("menu", "delete")
        ToolStripMenuItemFileDelete.Text = ResourceManager.GetText("menu", "delete")

        ' These four handlers are how changes made through Monitor1 reach the tree: created,
        ' removed and moved re-sync the affected parent folders, and modified is only relayed.
        AddHandler FileSystemInternalMonitor.Monitor1.Created, AddressOf FileSystemMonitor1_Created
        AddHandler FileSystemInternalMonitor.Monitor1.Removed, AddressOf FileSystemMonitor1_Removed
        AddHandler FileSystemInternalMonitor.Monitor1.Moved, AddressOf FileSystemMonitor1_Moved
        AddHandler FileSystemInternalMonitor.Monitor1.Modified, AddressOf FileSystemMonitor1_FileModified

    End Sub

    #Region "Windows Call Back"

    ''' <summary>
    ''' Sets theme.
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="pszSubAppName"></param>
    ''' <param name="pszSubIdList"></param>
    ''' <returns></returns>
    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String) As Integer
    End Function

    ''' <summary>
    ''' Get vertical scrollbar position.
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="nBar"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function GetScrollPos(hWnd As IntPtr, nBar As Integer) As Integer
    End Function

    ''' <summary>
    ''' Set vertical sollbar position.
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="nBar"></param>
    ''' <param name="nPos"></param>
    ''' <param name="bRedraw"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function SetScrollPos(hWnd As IntPtr, nBar As Integer, nPos As Integer, bRedraw As Boolean) As Integer
    End Function

    ''' <summary>
    ''' Creates the handle and applies the explorer theme.
    ''' </summary>
    Protected Overrides Sub CreateHandle()
        MyBase.CreateHandle()
        ' The theme call needs a window handle, so it follows the base CreateHandle. Because it
        ' lives here, it is applied again whenever the handle is recreated.
        SetWindowTheme(Me.Handle, "explorer", Nothing)
    End Sub

    ''' <summary>
    ''' Windows Proc callback.
    ''' </summary>
    ''' <param name="m"></param>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' For message number 641, all three context menus are closed before the base handling
        ' runs.
        If (m.Msg = 641) Then
            ContextMenuStripRoot.Close()
            ContextMenuStripFolder.Close()
            ContextMenuStripFile.Close()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Tree view node sorter class.
    ''' </summary>
    Private Class NodeSorter
        Implements IComparer

        ''' <summary>
        ''' Compare two nodes.
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim tx As TreeNode = CType(x, TreeNode)
            Dim ty As TreeNode = CType(y, TreeNode)

            'Compare the types of the nodes, which is represented by the index of ImageIndex.
            Dim imageCompare As Integer = System.Math.Max(tx.ImageIndex, 0) - System.Math.Max(ty.ImageIndex, 0)
            'Compare the text of the nodes.
            Dim textCompare As Integer = [String].Compare(tx.Text, ty.Text)

            ' Return the result.  We return the text comparison unless the 
            ' image comparison is non-zero.  That may seem confusing, but 
            ' it speeds up the sorting a little bit when the nodes aren't the
            ' same type.
            Return 1024 * imageCompare + textCompare
        End Function
    End Class

    #End Region

    #Region "Windows Proc Update Items"

    ''' <summary>
    ''' Updates items of a collection.
    ''' </summary>
    Protected Sub UpdateItems()
        ' Each root-level node is refreshed. UpdateItems skips nodes whose path is not a
        ' directory, so separators and missing roots stay as they are.
        For Each node As TreeNode In MyBase.Nodes
            UpdateItems(node)
        Next
    End Sub

    ''' <summary>
    ''' Updates items of an item.
    ''' </summary>
    ''' <param name="item"></param>
    Protected Sub UpdateItems(item As TreeNode)

        Dim itemPath As String = GetFullPath(item)
        Dim col As TreeNodeCollection = item.Nodes

        ' Check if path is a directory.
        If (Not Directory.Exists(itemPath)) Then Return

        Try

            ' Gets folders and files contained in the path.
            Dim folders As New List(Of String)(Directory.GetDirectories(itemPath))
            ' Folders are ordered by full path, which matches name order because all of them share
            ' the same parent. Files are ordered by name without extension, so "b.txt" comes after
            ' "a.zip".
            folders.Sort()
            Dim files As New List(Of String)(Directory.GetFiles(itemPath, Me.FileFilter))
            files.Sort(Function(x As String, y As String) [String].Compare(Path.GetFileNameWithoutExtension(x), Path.GetFileNameWithoutExtension(y)))

            ' Delete old folders and files.
            For i As Integer = col.Count - 1 To 0 Step -1
                If (col.Item(i).ImageIndex <> Me.ImageFileIndex) Then
                    If Not folders.Contains(GetFullPath(col.Item(i))) Then
                        ' Clearing the subtree first moves any selected descendant up to this
                        ' folder. The check below then moves the selection to the folder's parent
                        ' before the folder is removed.
                        RemoveSubItems(col.Item(i))
                        If (SelectedNode Is col.Item(i)) Then
                            SelectedNode = Me.SelectedNode.Parent
                        End If
                        col.RemoveAt(i)
                    End If
                ElseIf (col.Item(i).ImageIndex = Me.ImageFileIndex) Then
                    If Not files.Contains(GetFullPath(col.Item(i))) Then
                        If (SelectedNode Is col.Item(i)) Then
                            Me.SelectedNode = SelectedNode.Parent
                        End If
                        col.RemoveAt(i)
                    End If
                End If
            Next

            ' Adds new folders.
            For index As Integer = 0 To folders.Count - 1
                ' Missing folders are inserted at their sorted index. For example, existing [A, C]
                ' and disk [A, B, C]: B is missing at index 1 and is inserted there, giving [A, B,
                ' C].
                If (col.Find(Path.GetFileName(folders.Item(index)), False).Count = 0) Then
                    Dim node As TreeNode = New TreeNode
                    node.Name = Path.GetFileName(folders.Item(index))
                    node.Text = Path.GetFileName(folders.Item(index))
                    node.ImageIndex = Me.ImageFolderIndex
                    node.SelectedImageIndex = node.ImageIndex
                    node.ContextMenuStrip = ContextMenuStripFolder
                    col.Insert(index, node)
                End If
                ' Every folder is re-read, new or old, so each refresh scans the whole loaded
                ' depth from the disk.
                UpdateItems(col.Item(index))
            Next

            ' Adds new files.
            For index As Integer = 0 To files.Count - 1
                If (col.Find(Path.GetFileName(files.Item(index)), False).Count = 0) Then
                    Dim node As TreeNode = New TreeNode
                    node.Name = Path.GetFileName(files.Item(index))
                    node.Text = Path.GetFileNameWithoutExtension(files.Item(index))
                    node.ImageIndex = Me.ImageFileIndex
                    node.SelectedImageIndex = node.ImageIndex
                    node.ContextMenuStrip = ContextMenuStripFile
                    ' Files are placed after the folder block. With 3 folders, the first file goes
                    ' to position 3.
                    col.Insert(index + folders.Count, node)

                    RaiseEvent FileAdded(Me, files.Item(index), node)
                End If
            Next

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Remove all nodes in a node tree.
    ''' </summary>
    ''' <param name="node"></param>
    Protected Sub RemoveSubItems(node As TreeNode)
        If node Is Nothing Then Return
        ' Children are removed from back to front, each after its own subtree. A selected
        ' descendant climbs one level at a time and ends on the node passed in.
        For i As Integer = node.Nodes.Count - 1 To 0 Step -1
            RemoveSubItems(node.Nodes(i))
            If (SelectedNode Is node.Nodes(i)) Then
                Me.SelectedNode = Me.SelectedNode.Parent
            End If
            node.Nodes.RemoveAt(i)
        Next
    End Sub

    #End Region

    #Region "Misc"

    ''' <summary>
    ''' Gets node full path.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Protected Function GetFullPath(ByVal node As TreeNode) As String
        If node Is Nothing Then Return String.Empty
        ' Segments are joined from the root down. For example, root Name "C:\Data", then "Docs",
        ' then "a.txt" gives "C:\Data\Docs\a.txt".
        If node.Parent IsNot Nothing Then Return Path.Combine(GetFullPath(node.Parent), node.Name)
        Return node.Name
    End Function

    ''' <summary>
    ''' Finds a node.
    ''' </summary>
    ''' <param name="nodeCollection"></param>
    ''' <param name="path"></param>
    ''' <param name="searchAllChildren"></param>
    ''' <returns></returns>
    Protected Function FindNode(nodeCollection As TreeNodeCollection, path As String, searchAllChildren As Boolean) As TreeNode
        If nodeCollection Is Nothing Then Return Nothing
        Dim resultNode As TreeNode = Nothing
        For Each node As TreeNode In nodeCollection
            Dim nodePath As String = GetFullPath(node)
            ' An exact match wins at any level, so a folder or root path returns that node and not
            ' one of its children.
            If (StringExtension.PathEquals(path, nodePath)) Then
                resultNode = node
                Exit For
            ElseIf (node.Nodes.Count > 0 And searchAllChildren) Then
                Dim nodeSubPath As String = nodePath.TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
                ' The separator is appended before the prefix test so that "C:\Data2\x" does not
                ' descend into "C:\Data"; a root that ends with one, such as "C:\", keeps just one.
                ' The search follows only the first node whose path is a prefix.
                If (StringExtension.PathEquals(path.Substring(0, Math.Min(path.Length, nodeSubPath.Length)), nodeSubPath)) Then
                    resultNode = FindNode(node.Nodes, path, searchAllChildren)
                    Exit For
                End If
            End If
        Next
        Return resultNode
    End Function

    ''' <summary>
    ''' Gets the root node.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Protected Function GetRootNode(node As TreeNode) As TreeNode
        If (node Is Nothing) Then Return Nothing
        If (node.Parent IsNot Nothing) Then
            ' Climbs to the root-level node. DragOver uses it to keep moves inside one root.
            Return GetRootNode(node.Parent)
        End If
        Return node
    End Function

    ''' <summary>
    ''' Check whether a specific parentNode have a node as a child or sub child.
    ''' </summary>
    ''' <param name="parentNode"></param>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Protected Function ContainsNode(parentNode As TreeNode, node As TreeNode) As Boolean
        If (parentNode Is Nothing) Then Return False
        If (node Is Nothing) Then Return False
        ' Only true descendants count: a root, or parentNode itself, gives False. For example, a
        ' file two levels below parentNode reaches it on the second step up.
        If (node.Parent Is Nothing) Then
            Return False
        Else
            If (node.Parent Is parentNode) Then Return True
            Return ContainsNode(parentNode, node.Parent)
        End If
    End Function

    ''' <summary>
    ''' Gets all display node which are visible in TreeView.
    ''' </summary>
    ''' <param name="nodes"></param>
    ''' <returns></returns>
    Protected Function GetDisplayNodes(nodes As TreeNodeCollection) As List(Of TreeNode)

        Dim result As New List(Of TreeNode)

        For Each node As TreeNode In nodes
            result.Add(node)
            ' Nodes are listed in pre-order, and the children of collapsed nodes are skipped even
            ' when they are loaded.
            If (node.IsExpanded) Then
                result.AddRange(GetDisplayNodes(node.Nodes))
            End If
        Next

        Return result

    End Function

    ''' <summary>
    ''' Gets all folder nodes contained in a TreeNodeCollection.
    ''' </summary>
    ''' <param name="nodes"></param>
    ''' <param name="foldersPathList"></param>
    Protected Sub GetFolders(nodes As TreeNodeCollection, foldersPathList As List(Of String))
        For Each node As TreeNode In nodes
            ' Every non-file node counts as a folder, and the descent stops at file nodes.
            If Not (node.ImageIndex = ImageFileIndex) Then
                foldersPathList.Add(GetFullPath(node))
                GetFolders(node.Nodes, foldersPathList)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gets all file nodes contained in a TreeNodeCollection.
    ''' </summary>
    ''' <param name="nodes"></param>
    ''' <param name="filesPathList"></param>
    Protected Sub GetFiles(nodes As TreeNodeCollection, filesPathList As List(Of String))
        For Each node As TreeNode In nodes
            If Not (node.ImageIndex = ImageFileIndex) Then
                GetFiles(node.Nodes, filesPathList)
            Else
                filesPathList.Add(GetFullPath(node))
                ' Each file node found also gets the control font back, which clears any per-node
                ' font set earlier.
                node.NodeFont = Me.Font
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks whether a node is a file node.
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    Protected Function IsFileNode(node As TreeNode) As Boolean
        If node Is Nothing Then Return False
        ' The node kind is decided only by ImageIndex.
        If node.ImageIndex <> Me.ImageFileIndex Then Return False
        Return True
    End Function

    ''' <summary>
    ''' File system element created handler.
    ''' </summary>
    ''' <param name="src"></param>
    Protected Sub Element_Created(src As String)
        ' Only the parent folder is re-synced. If the parent is not in the tree, for example
        ' outside every root, the event changes nothing.
        Dim node As TreeNode = FindNode(Nodes, Path.GetDirectoryName(src), True)
        If (node IsNot Nothing) Then
            Me.BeginUpdate()
            UpdateItems(node)
            Me.EndUpdate()
            Dim createdNode As TreeNode = FindNode(Nodes, src, True)
            If (createdNode IsNot Nothing) Then
                ' EnsureVisible expands the ancestors and scrolls so the new element is shown.
                createdNode.EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' File system element removed handler.
    ''' </summary>
    ''' <param name="src"></param>
    Protected Sub Element_Removed(src As String)
        ' The removed element's node disappears when its parent is compared with the disk again.
        Dim node As TreeNode = FindNode(Nodes, Path.GetDirectoryName(src), True)
        If (node IsNot Nothing) Then
            Me.BeginUpdate()
            UpdateItems(node)
            Me.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' File system folder/file moved handler.
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="dst"></param>
    Protected Sub Element_Moved(src As String, dst As String)

        Me.BeginUpdate()

        ' Disable selection.
        Dim currentSelectedNode As TreeNode = SelectedNode
        ' With no selection, the checks in UpdateItems that move a removed selected node to its
        ' parent never match. The same node object is selected again afterwards.
        SelectedNode = Nothing

        ' Updates old folder.
        Dim oldNode As TreeNode = FindNode(Nodes, Path.GetDirectoryName(src), True)
        If (oldNode IsNot Nothing) Then
            UpdateItems(oldNode)
        End If

        ' Updates new folder.
        Dim newNode As TreeNode = FindNode(Nodes, Path.GetDirectoryName(dst), True)
        If newNode IsNot Nothing Then
            UpdateItems(newNode)
        End If

        ' Restors selection.
        SelectedNode = currentSelectedNode

        Me.EndUpdate()

    End Sub

    ''' <summary>
    ''' Gets the TreeView's scroll bar position.
    ''' </summary>
    ''' <returns></returns>
    Protected Function GetTreeViewScrollPos() As Point
        ' Bar 0 is the horizontal scroll bar (X) and bar 1 the vertical one (Y).
        Return New Point(GetScrollPos(Me.Handle, 0), GetScrollPos(Me.Handle, 1))
    End Function

    ''' <summary>
    ''' Set the TreeView's scroll bar position.
    ''' </summary>
    ''' <param name="pos"></param>
    Protected Sub SetTreeViewScrollPos(pos As Point)
        ' Writes X to the horizontal bar and Y to the vertical one, redrawing each, so a position
        ' read by GetTreeViewScrollPos can be applied again.
        SetScrollPos(Me.Handle, 0, pos.X, True)
        SetScrollPos(Me.Handle, 1, pos.Y, True)
    End Sub

    #End Region

End Class
