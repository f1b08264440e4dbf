' A drop-down toolbar button mirrors a folder tree on disk as nested menus. Each subfolder becomes
' a submenu item with a folder image, each file matching FileFilter becomes a plain item, and
' clicking a file item makes it the checked SelectedItem. UpdateItems brings the existing menus in
' line with the disk listing level by level, keeping the items that still match. It is called by
' each of the four public property setters and by every Created, Removed or Moved event of the
' shared file monitor, which is then passed on. An item's Name holds its file or folder name and
' the button's Name holds the root path, so GetFullPath rebuilds a path by joining Names up the
' owner chain; folder items are told from file items only by having an Image.
Option Compare Text

Imports System.IO
Imports System.Reflection
Imports System.ComponentModel


Public Class ToolStripButtonExplorer
    Inherits ToolStripDropDownButton

    ''' <summary>
    ''' The handlers set here cover only the button's own drop-down; UpdateItems attaches the same
    ''' four to each folder submenu it creates and detaches them before discarding one.
    ''' </summary>
    Sub New()
        AddHandler Me.MouseEnter, AddressOf ToolStripButton_MouseEnter

        AddHandler Me.DropDown.ItemClicked, AddressOf ToolStripDropDown_ItemClicked
        AddHandler Me.DropDown.MouseEnter, AddressOf ToolStripDropDown_MouseEnter
        AddHandler Me.DropDown.MouseWheel, AddressOf ToolStripDropDown_MouseWheel
        AddHandler Me.DropDown.VisibleChanged, AddressOf ToolStripDropDown_VisibleChanged
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Setting the root also renames the button, which GetFullPath uses as the first path segment,
    ''' then refreshes the menus. The monitor handlers are removed before being added so that
    ''' setting the property again leaves one subscription rather than one per set; RemoveHandler on
    ''' a handler not yet attached does nothing.
    ''' </summary>
    <Category("Data")> _
    <Description("Répertoire racine.")> _
    <DefaultValue(GetType(String), "")> _
    Public Property RootDirectory() As String
        Get
            Return _rootDirectory
        End Get
        Set(ByVal value As String)
            _rootDirectory = value
            Me.Name = _rootDirectory

            UpdateItems()

            RemoveHandler FileSystemInternalMonitor.Monitor1.Created, AddressOf FileSystemMonitor1_Created
            RemoveHandler FileSystemInternalMonitor.Monitor1.Removed, AddressOf FileSystemMonitor1_Removed
            RemoveHandler FileSystemInternalMonitor.Monitor1.Moved, AddressOf FileSystemMonitor1_Moved
            RemoveHandler FileSystemInternalMonitor.Monitor1.Modified, AddressOf FileSystemMonitor1_FileModified

            AddHandler FileSystemInternalMonitor.Monitor1.Created, AddressOf FileSystemMonitor1_Created
            AddHandler FileSystemInternalMonitor.Monitor1.Removed, AddressOf FileSystemMonitor1_Removed
            AddHandler FileSystemInternalMonitor.Monitor1.Moved, AddressOf FileSystemMonitor1_Moved
            AddHandler FileSystemInternalMonitor.Monitor1.Modified, AddressOf FileSystemMonitor1_FileModified
        End Set
    End Property
    ''' <summary>
    ''' While no existing directory is set, UpdateItems returns at once, so setting the other
    ''' properties first changes no menu.
    ''' </summary>
    Private _rootDirectory As String = String.Empty

    ''' <summary>
    ''' The filter goes to Directory.GetFiles both for the files listed in a folder and for the
    ''' subtree search that hides empty folders.
    ''' </summary>
    <Category("Behavior")> _
    <Description("Filtage des extensions de fichier.")> _
    <DefaultValue(GetType(String), "*.*")> _
    Public Property FileFilter() As String
        Get
            Return _fileFilter
        End Get
        Set(ByVal value As String)
            _fileFilter = value
            UpdateItems()
        End Set
    End Property
    Private _fileFilter As String = "*.*"

    ''' <summary>
    ''' Only item texts change; Names keep the extension, so paths and lookups are unaffected.
    ''' </summary>
    <Category("Behavior")> _
    <Description("Affichage des extensions de fichier.")> _
    <DefaultValue(GetType(Boolean), "True")> _
    Public Property ShowFileExtension() As Boolean
        Get
            Return _showFileExtension
        End Get
        Set(ByVal value As Boolean)
            _showFileExtension = value
            UpdateItems()
        End Set
    End Property
    Private _showFileExtension As Boolean = True

    ''' <summary>
    ''' When set, a folder counts as empty if no file matching FileFilter lies anywhere beneath it,
    ''' even when it holds other files or subfolders.
    ''' </summary>
    <Category("Behavior")> _
    <Description("Les répertoires vides ne sont pas affichés.")> _
    <DefaultValue(GetType(Boolean), "True")> _
    Public Property IgnoreEmptyDirectory() As Boolean
        Get
            Return _ignoreEmptyDirectory
        End Get
        Set(ByVal value As Boolean)
            _ignoreEmptyDirectory = value
            UpdateItems()
        End Set
    End Property
    Private _ignoreEmptyDirectory As Boolean = True

    ''' <summary>
    ''' Only items of exactly type ToolStripMenuItem are checked and unchecked, so a derived item
    ''' type can be selected without a check mark. Assigning the current value returns early, so
    ''' SelectedItemChanged fires only on a real change, including a change to Nothing.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Property SelectedItem() As ToolStripMenuItem
        Get
            Return _selectedItem
        End Get
        Set(ByVal value As ToolStripMenuItem)
            If value Is _selectedItem Then Return

            If _selectedItem IsNot Nothing AndAlso _selectedItem.GetType Is GetType(ToolStripMenuItem) Then
                _selectedItem.Checked = False
            End If
            _selectedItem = value
            If _selectedItem IsNot Nothing AndAlso _selectedItem.GetType Is GetType(ToolStripMenuItem) Then
                _selectedItem.Checked = True
            End If

            RaiseEvent SelectedItemChanged(Me, _selectedItem)
        End Set
    End Property
    Private _selectedItem As ToolStripMenuItem = Nothing

#End Region

    ''' <summary>
    ''' Raises SelectedItemChanged with Nothing if an item was selected, and raises nothing
    ''' otherwise.
    ''' </summary>
    Public Sub ClearSelection()
        Me.SelectedItem = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes the whole tree from the root, recursing into every folder submenu.
    ''' </summary>
    Protected Sub UpdateItems()
        Me.UpdateItems(Me.DropDown, Me.RootDirectory)
    End Sub

    ''' <summary>
    ''' Joins Names from the top ancestor down: the recursion ends at the first item with no owner
    ''' item and uses its Name as the first segment. Example: button C:\Docs, folder item A, file
    ''' item b.txt give C:\Docs\A\b.txt.
    ''' </summary>
    Protected Function GetFullPath(ByVal item As ToolStripItem) As String
        If item Is Nothing Then
            Return String.Empty
        End If

        If item.OwnerItem IsNot Nothing Then
            Return Path.Combine(GetFullPath(item.OwnerItem), item.Name)
        End If

        Return item.Name
    End Function

    ''' <summary>
    ''' Builds the displayed path relative to this button by joining item texts and stopping below
    ''' Me, so with extensions hidden the file above reads A\b.
    ''' </summary>
    Protected Function GetFullText(ByVal item As ToolStripItem) As String
        If item Is Nothing Then
            Return String.Empty
        End If

        If item.OwnerItem IsNot Me Then
            Return Path.Combine(GetFullText(item.OwnerItem), item.Text)
        End If

        Return item.Text
    End Function

    ''' <summary>
    ''' Checks one menu level for an item whose full path matches. With searchAllChildren it
    ''' descends only into the first folder whose path plus a separator starts the searched path,
    ''' and returns that submenu's result without trying later siblings. Returns Nothing when
    ''' nothing matches or dropDown is Nothing.
    ''' </summary>
    Protected Function FindItem(ByVal dropDown As ToolStripDropDown, ByVal path As String, ByVal searchAllChildren As Boolean) As ToolStripMenuItem
        If dropDown Is Nothing Then
            Return Nothing
        End If

        For Each item As ToolStripMenuItem In dropDown.Items.OfType(Of ToolStripMenuItem)()
            Dim itemPath As String = GetFullPath(item)
            If StringExtension.PathEquals(path, itemPath) Then
                Return item
            End If

            If (item.DropDown.Items.Count > 0 And searchAllChildren) Then
                ' Example: searching C:\Docs\A\b.txt under folder C:\Docs\A takes the first 10
                ' characters, C:\Docs\A\, which equal the prefix, so the search descends. The
                ' trailing separator keeps folder A from matching a path inside a sibling named
                ' AB, and Math.Min keeps Substring within a path shorter than the prefix.
                Dim folderPrefix As String = itemPath & System.IO.Path.DirectorySeparatorChar
                If StringExtension.PathEquals(path.Substring(0, Math.Min(path.Length, folderPrefix.Length)), folderPrefix) Then
                    Return Me.FindItem(item.DropDown, path, searchAllChildren)
                End If
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' With searchAllChildren, returns the full paths of all file items below dropDown. Without it,
    ''' returns the paths of the items on that level only, folders included, since only the
    ''' recursion step is skipped.
    ''' </summary>
    Protected Function GetFiles(ByVal dropDown As ToolStripDropDown, ByVal searchAllChildren As Boolean) As List(Of String)
        Dim fileList As New List(Of String)

        Me.GetFiles(dropDown, searchAllChildren, fileList)

        Return fileList
    End Function

#Region "Event handlers"
    ''' <summary>
    ''' BeforeUpdate and AfterUpdate are raised once for each menu level UpdateItems refreshes, with
    ''' that submenu as argument, so one refresh raises them for every folder submenu too; a level
    ''' whose directory does not exist raises neither.
    ''' </summary>
    Public Event BeforeUpdate(ByVal sender As Object, ByVal dropDownCollection As ToolStripDropDown)
    Public Event AfterUpdate(ByVal sender As Object, ByVal dropDownCollection As ToolStripDropDown)
    Public Event SelectedItemChanged(ByVal sender As Object, ByVal item As ToolStripMenuItem)
    Public Event FileSystemElementCreated(ByVal sender As Object, ByVal path As String)
    Public Event FileSystemElementRemoved(ByVal sender As Object, ByVal path As String)
    Public Event FileSystemElementMoved(ByVal sender As Object, ByVal oldPath As String, ByVal newPath As String)
    Public Event FileSystemFileModified(ByVal sender As Object, ByVal path As String)
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Brings one menu level in line with folder itemPath and recurses into each kept subfolder. It
    ''' relies on the order it maintains: folder items first in sorted directory order, then file
    ''' items in sorted file order, so index i holds the i-th folder once folders are added. The
    ''' early Returns also skip AfterUpdate and ResumeLayout, which is why they come before
    ''' SuspendLayout and BeforeUpdate.
    ''' </summary>
    Private Sub UpdateItems(ByVal dropDown As ToolStripDropDown, ByVal itemPath As String)
        Try
            If dropDown Is Nothing Then
                Return
            End If

            If Not Directory.Exists(itemPath) Then
                Return
            End If

            dropDown.SuspendLayout()

            RaiseEvent BeforeUpdate(Me, dropDown)

            ' GetDirectories returns full paths starting with itemPath, the same form GetFullPath
            ' builds from item Names, so the Contains checks below compare like with like.
            ' List.Contains uses default case-sensitive equality, not the Text comparison set at
            ' the top of the file.
            Dim directoryList As List(Of String) = New List(Of String)(Directory.GetDirectories(itemPath))
            If _ignoreEmptyDirectory Then
                For i As Integer = directoryList.Count - 1 To 0 Step -1
                    ' A folder is kept only if some file matching FileFilter lies anywhere below
                    ' it, or if it can't be searched: then the rest of the menu is still built and
                    ' its own menu shows what can be read. Each nesting level scans its whole
                    ' subtree again, so the cost grows with depth.
                    Try
                        If Directory.GetFiles(directoryList(i), FileFilter, SearchOption.AllDirectories).Count = 0 Then
                            directoryList.RemoveAt(i)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            ' Folders sort by full path; as they share the prefix itemPath, this orders them by
            ' name.
            directoryList.Sort()

            Dim fileList As New List(Of String)(Directory.GetFiles(itemPath, FileFilter))
            ' Files sort by name without extension through String.Compare, which is
            ' culture-sensitive and not affected by Option Compare Text.
            fileList.Sort(Function(x As String, y As String) _
                              String.Compare(Path.GetFileNameWithoutExtension(x), _
                                             Path.GetFileNameWithoutExtension(y)))

            'Suppression des items obsolètes
            For i As Integer = dropDown.Items.Count - 1 To 0 Step -1
                ' Items other than exact ToolStripMenuItems are dropped on every update, which
                ' lets RemoveSubItems and the casts below treat every remaining item as a
                ' ToolStripMenuItem.
                If Not dropDown.Items(i).GetType Is GetType(ToolStripMenuItem) Then
                    dropDown.Items.RemoveAt(i)
                    Continue For
                End If

                Dim toolStripDropDownItem As ToolStripMenuItem = CType(dropDown.Items(i), ToolStripMenuItem)
                ' A folder item is recognised by its Image, which only folder items receive.
                ' Before it goes, its submenu handlers are detached and its descendants removed
                ' the same way, so no handler stays on discarded menus.
                If toolStripDropDownItem.Image IsNot Nothing Then
                    If Not directoryList.Contains(GetFullPath(toolStripDropDownItem)) Then
                        RemoveHandler toolStripDropDownItem.DropDown.ItemClicked, AddressOf ToolStripDropDown_ItemClicked
                        RemoveHandler toolStripDropDownItem.DropDown.MouseEnter, AddressOf ToolStripDropDown_MouseEnter
                        RemoveHandler toolStripDropDownItem.DropDown.MouseWheel, AddressOf ToolStripDropDown_MouseWheel
                        RemoveHandler toolStripDropDownItem.DropDown.VisibleChanged, AddressOf ToolStripDropDown_VisibleChanged
                        Me.RemoveSubItems(toolStripDropDownItem)
                        dropDown.Items.RemoveAt(i)
                    End If
                ElseIf Not fileList.Contains(GetFullPath(toolStripDropDownItem)) Then
                    dropDown.Items.RemoveAt(i)
                End If
            Next

            'Ajout des répertoires
            For i As Integer = 0 To directoryList.Count - 1
                ' Inserting a missing folder at index i keeps the order: the folder items already
                ' present are a subset in the same sorted order, so after step i indices 0 to i
                ' hold the first i+1 folders. The recursive call then reads index i, whether the
                ' item was just created or already there.
                If dropDown.Items.Find(Path.GetFileName(directoryList.Item(i)), False).Count = 0 Then
                    Dim toolStripDropDownItem As New ToolStripMenuItem
                    toolStripDropDownItem.Name = Path.GetFileName(directoryList.Item(i))
                    toolStripDropDownItem.Text = Path.GetFileName(directoryList.Item(i))
                    toolStripDropDownItem.ImageScaling = ToolStripItemImageScaling.None
                    toolStripDropDownItem.Image = My.Resources.Folder_16
                    AddHandler toolStripDropDownItem.DropDown.ItemClicked, AddressOf ToolStripDropDown_ItemClicked
                    AddHandler toolStripDropDownItem.DropDown.MouseEnter, AddressOf ToolStripDropDown_MouseEnter
                    AddHandler toolStripDropDownItem.DropDown.MouseWheel, AddressOf ToolStripDropDown_MouseWheel
                    AddHandler toolStripDropDownItem.DropDown.VisibleChanged, AddressOf ToolStripDropDown_VisibleChanged
                    dropDown.Items.Insert(i, toolStripDropDownItem)
                End If

                Me.UpdateItems(CType(dropDown.Items(i), ToolStripMenuItem).DropDown, directoryList.Item(i))
            Next

            'Ajout des fichiers (les items doivent déjà être triés par ordre alphabétique, il ne reste plus qu'à les traiter un par un)
            For i As Integer = 0 To fileList.Count - 1
                ' File items go after all folder items, at i plus the folder count, by the same
                ' reasoning as for folders. They get no Image, which is what marks them as files
                ' everywhere else.
                If dropDown.Items.Find(Path.GetFileName(fileList.Item(i)), False).Count = 0 Then
                    Dim toolStripDropDownItem As New ToolStripMenuItem
                    toolStripDropDownItem.Name = Path.GetFileName(fileList.Item(i))
                    toolStripDropDownItem.ImageScaling = ToolStripItemImageScaling.None
                    dropDown.Items.Insert(i + directoryList.Count, toolStripDropDownItem)
                End If
                ' New and existing file items alike take their text, so ShowFileExtension reaches
                ' menus already built.
                dropDown.Items.Find(Path.GetFileName(fileList.Item(i)), False)(0).Text = If(ShowFileExtension, _
                                                    Path.GetFileName(fileList.Item(i)), _
                                                    Path.GetFileNameWithoutExtension(fileList.Item(i)))
            Next
        Catch ex As Exception
            ' A folder that can't be read, or an invalid filter, ends this menu's update where it
            ' is; the menu is still closed below as after a full update, so its layout resumes.
        End Try

        ' Reached after a full update or a caught exception, but not after an early Return.
        RaiseEvent AfterUpdate(Me, dropDown)

        dropDown.ResumeLayout(False)
        dropDown.PerformLayout()
    End Sub

    ''' <summary>
    ''' Empties a folder item's submenu from the end, detaching the four handlers of nested folder
    ''' items and recursing into them first. DirectCast assumes every item is a ToolStripMenuItem,
    ''' which UpdateItems ensures on the levels it refreshes.
    ''' </summary>
    Private Sub RemoveSubItems(ByVal item As ToolStripMenuItem)
        Dim dropDownItem As ToolStripMenuItem

        For i As Integer = item.DropDown.Items.Count - 1 To 0 Step -1
            dropDownItem = DirectCast(item.DropDown.Items.Item(i), ToolStripMenuItem)
            If dropDownItem.Image IsNot Nothing Then
                RemoveHandler dropDownItem.DropDown.ItemClicked, AddressOf ToolStripDropDown_ItemClicked
                RemoveHandler dropDownItem.DropDown.MouseEnter, AddressOf ToolStripDropDown_MouseEnter
                RemoveHandler dropDownItem.DropDown.MouseWheel, AddressOf ToolStripDropDown_MouseWheel
                RemoveHandler dropDownItem.DropDown.VisibleChanged, AddressOf ToolStripDropDown_VisibleChanged
                Me.RemoveSubItems(dropDownItem)
            End If
            item.DropDown.Items.RemoveAt(i)
        Next
    End Sub

    ''' <summary>
    ''' Scrolls one step per wheel event whatever the size of delta, and only while the cursor is
    ''' over the menu and items lie beyond the item area in the wheel's direction. It briefly moves
    ''' the cursor 5 pixels above or below the item area at its horizontal centre, passes that point
    ''' to Utils.DoMouseClick, then puts the cursor back.
    ''' </summary>
    Private Sub ScrollDropDown(ByVal delta As Integer, ByVal dropDown As ToolStripDropDown)
        If dropDown Is Nothing Then
            Return
        End If

        If dropDown.Items.Count = 0 Then
            Return
        End If

        Dim dropDownRectangle As Rectangle = dropDown.Bounds

        ' The drop-down is a top-level window, so its Bounds are in screen coordinates like
        ' Cursor.Position.
        If dropDownRectangle.Contains(Cursor.Position) Then
            Dim firstItemRectangle As Rectangle = dropDown.Items.Item(0).Bounds
            Dim lastItemRectangle As Rectangle = dropDown.Items.Item(dropDown.Items.Count - 1).Bounds
            Dim cursorPosition As Point = Cursor.Position
            Dim toolStripDropDownScreen As Rectangle = dropDown.RectangleToScreen(dropDown.DisplayRectangle)

            ' Item bounds and DisplayRectangle are both client coordinates. Example: with the item
            ' area starting at y 16 and the first item's top at -50, the point (x, -50) is outside
            ' it, so the list is scrolled down and wheel-up has room. Bottom - 1 is used for the
            ' last item because Bottom is the first row past it.
            If (delta > 0) And Not dropDown.DisplayRectangle.Contains(dropDown.DisplayRectangle.X, firstItemRectangle.Top) Then
                Cursor.Position = New Point(toolStripDropDownScreen.Left + toolStripDropDownScreen.Width \ 2, toolStripDropDownScreen.Top - 5)
                Utils.DoMouseClick(Cursor.Position)
                Cursor.Position = cursorPosition
            ElseIf (delta < 0) And Not dropDown.DisplayRectangle.Contains(dropDown.DisplayRectangle.X, lastItemRectangle.Bottom - 1) Then
                Cursor.Position = New Point(toolStripDropDownScreen.Left + toolStripDropDownScreen.Width \ 2, toolStripDropDownScreen.Bottom + 5)
                Utils.DoMouseClick(Cursor.Position)
                Cursor.Position = cursorPosition
            End If
        End If
    End Sub
#End Region

#Region "Private Helper Methods"
    ''' <summary>
    ''' Recursive worker for GetFiles, appending to the caller's list in menu order.
    ''' </summary>
    Private Sub GetFiles(ByVal dropDown As ToolStripDropDown, ByVal searchAllChildren As Boolean, ByVal fileList As List(Of String))
        Dim item As ToolStripMenuItem
        For Each item In dropDown.Items.OfType(Of ToolStripMenuItem)()
            If item.Image IsNot Nothing And searchAllChildren Then
                Me.GetFiles(item.DropDown, searchAllChildren, fileList)
            Else
                fileList.Add(Me.GetFullPath(item))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each reflection helper looks up a non-public instance method of ToolStripDropDownMenu by
    ''' name and exact parameter list and does nothing if none is found, so a runtime without that
    ''' method loses only the scrolling.
    ''' </summary>
    Private Sub ResetScrollPositionReflection(ByVal dropDown As ToolStripDropDown)
        Dim methodInformation As MethodInfo

        methodInformation = GetType(ToolStripDropDownMenu).GetMethod("ResetScrollPosition", _
                                                                     BindingFlags.NonPublic Or _
                                                                     BindingFlags.Instance, _
                                                                     Nothing, _
                                                                     New Type() {}, _
                                                                     Nothing)

        If methodInformation IsNot Nothing Then
            methodInformation.Invoke(dropDown, New Object() {})
        End If
    End Sub

    Private Sub RestoreScrollPositionReflection(ByVal dropDown As ToolStripDropDown)
        Dim methodInformation As MethodInfo

        methodInformation = GetType(ToolStripDropDownMenu).GetMethod("RestoreScrollPosition", _
                                                                     BindingFlags.NonPublic Or _
                                                                     BindingFlags.Instance, _
                                                                     Nothing, _
                                                                     New Type() {}, _
                                                                     Nothing)

        If methodInformation IsNot Nothing Then
            methodInformation.Invoke(dropDown, New Object() {})
        End If
    End Sub

    Private Sub ScrollInternalReflection(ByVal dropDown As ToolStripDropDown, ByVal up As Boolean)
        Dim methodInformation As MethodInfo

        methodInformation = GetType(ToolStripDropDownMenu).GetMethod("ScrollInternal", _
                                                                     BindingFlags.NonPublic Or BindingFlags.Instance, _
                                                                     Nothing, _
                                                                     New Type() {GetType(Boolean)}, _
                                                                     Nothing)

        If methodInformation IsNot Nothing Then
            methodInformation.Invoke(dropDown, New Object() {up})
        End If
    End Sub

    ''' <summary>
    ''' The VisibleChanged handler uses this Integer overload; Invoke needs dropDown to be a
    ''' ToolStripDropDownMenu.
    ''' </summary>
    Private Sub ScrollInternalReflection(ByVal dropDown As ToolStripDropDown, ByVal delta As Integer)
        Dim methodInformation As MethodInfo

        methodInformation = GetType(ToolStripDropDownMenu).GetMethod("ScrollInternal", _
                                                                     BindingFlags.NonPublic Or BindingFlags.Instance, _
                                                                     Nothing, _
                                                                     New Type() {GetType(Integer)}, _
                                                                     Nothing)

        If methodInformation IsNot Nothing Then
            methodInformation.Invoke(dropDown, New Object() {delta})
        End If
    End Sub
#End Region

#Region "Private Event Handlers"
    ''' <summary>
    ''' Wheel input goes to the focused control, so the tool strip takes focus on entry, and each
    ''' drop-down takes focus when the mouse enters it so its MouseWheel handler receives the wheel.
    ''' </summary>
    Private Sub ToolStripButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Me.Owner.Focus()
    End Sub

    ''' <summary>
    ''' Only file items become the selection: anything not exactly a ToolStripMenuItem, and folder
    ''' items with their Image, are ignored.
    ''' </summary>
    Private Sub ToolStripDropDown_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.GetType IsNot GetType(ToolStripMenuItem) Then
            Return
        End If

        If e.ClickedItem.Image IsNot Nothing Then
            Return
        End If

        Me.SelectedItem = CType(e.ClickedItem, ToolStripMenuItem)
    End Sub

    Private Sub ToolStripDropDown_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        Dim dropDown As ToolStripDropDown = CType(sender, ToolStripDropDown)

        dropDown.Focus()
    End Sub

    Private Sub ToolStripDropDown_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim dropDown As ToolStripDropDown = CType(sender, ToolStripDropDown)

        Me.ScrollDropDown(e.Delta, dropDown)
    End Sub

    ''' <summary>
    ''' When a menu is shown, passes the offset between the first item's top and the top of the item
    ''' area to the private ScrollInternal(Integer), e.g. -50 - 16 = -66 for a menu left scrolled;
    ''' the offset is 0 when the first item already sits at the top.
    ''' </summary>
    Private Sub ToolStripDropDown_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim dropDown As ToolStripDropDown = CType(sender, ToolStripDropDown)

        If dropDown.Visible Then
            Me.ScrollInternalReflection(dropDown, dropDown.Items.Item(0).Bounds.Top - dropDown.DisplayRectangle.Top)
        End If
    End Sub

    ''' <summary>
    ''' Created, Removed and Moved refresh the whole tree from the root, whichever path changed,
    ''' before forwarding the event, so subscribers see the updated menus; src and dst are passed on
    ''' unchanged.
    ''' </summary>
    Private Sub FileSystemMonitor1_Created(ByVal sender As Object, ByVal src As String)
        Me.UpdateItems()

        RaiseEvent FileSystemElementCreated(Me, src)
    End Sub

    Private Sub FileSystemMonitor1_Removed(ByVal sender As Object, ByVal src As String)
        Me.UpdateItems()

        RaiseEvent FileSystemElementRemoved(Me, src)
    End Sub

    Private Sub FileSystemMonitor1_Moved(ByVal sender As Object, ByVal src As String, ByVal dst As String)
        Me.UpdateItems()

        RaiseEvent FileSystemElementMoved(Me, src, dst)
    End Sub

    ''' <summary>
    ''' A modified file changes no name, so the menus stay as they are and the event is only
    ''' forwarded.
    ''' </summary>
    Private Sub FileSystemMonitor1_FileModified(ByVal sender As Object, ByVal src As String)
        RaiseEvent FileSystemFileModified(Me, src)
    End Sub
#End Region

End Class
