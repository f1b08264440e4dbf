''' <summary>
''' Drives the file-explorer tree, the map drop-down button and the file-system monitor as a user
''' would, calling protected On... handlers by reflection and answering the modal dialogs they open
''' from inside the dialog's own message loop. Each test works in a fresh temp folder filled by
''' NewMap and viewed through NewTree. Tests that start Form1 use the program's global map and
''' device folders instead, and close the form at the end. A dialog answer has to be queued before
''' the click or key that opens the dialog, because that call blocks until the dialog closes.
''' </summary>
Public Class ExplorerTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own empty folder named by
    ''' a fresh GUID.
    ''' </summary>
    Private ReadOnly _dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ExplorerTests", Guid.NewGuid().ToString("N"))).FullName

    ' Calls a protected On... method of a control, as the control does when the user acts on it
    Private Shared Sub Raise(ByVal control As Object, ByVal name As String, ByVal e As EventArgs)
        ' NonPublic with Instance finds protected methods such as OnKeyDown, and Invoke passes the
        ' event arguments as their one parameter.
        control.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    ' Answers the next modal window (name dialog or message box): Application.Idle runs in its loop
    Private Shared Sub Answer(ByVal result As DialogResult, Optional ByVal name As String = Nothing)
        ' The handler is declared before it is assigned so that the lambda can name itself in
        ' RemoveHandler.
        Dim handler As EventHandler = Nothing
        handler = Sub()
                      ' The last visible modal form is the dialog opened most recently; while none
                      ' is shown yet, the handler returns and waits for the next Idle.
                      Dim modal As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                      If modal Is Nothing Then Return
                      ' Removing the handler first makes each call answer one dialog only; a
                      ' second dialog needs another call or a timer.
                      RemoveHandler Application.Idle, handler
                      If name Is Nothing Then modal.DialogResult = result : Return
                      ' The name is typed and ButtonOk clicked so that the dialog's own handling
                      ' of the name runs, which is how the '/' gets dropped in the first test.
                      modal.Controls.Find("TextBoxFileName", True)(0).Text = name
                      CType(modal.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    ''' <summary>
    ''' Saves a two-point track into folder, creating it if needed, and returns the name with '.map'
    ''' appended, since SaveAs is given no extension: folder X and name "a" give X\a.map.
    ''' </summary>
    Private Function NewMap(ByVal folder As String, ByVal name As String) As String
        Dim map As New MapFile With {.TrackWidth = 10, .TrackCoordinateList = New List(Of GeoCoordinate) From {New GeoCoordinate(4.1, 43.9), New GeoCoordinate(4.2, 44.0)}}
        map.SaveAs(Path.Combine(Directory.CreateDirectory(folder).FullName, name))
        Return Path.Combine(folder, name & ".map")
    End Function

    Private Function NewTree() As TreeViewExplorerMapFile
        Return New TreeViewExplorerMapFile With {.FileFilter = "*.map", .RootDirectory = _dir}
    End Function

    <Fact>
    Public Sub NewFolderReachesTheOtherTreesAndF5ShowsOutsideFiles()
        Dim tree As TreeViewExplorerMapFile = NewTree(), other As TreeViewExplorerMapFile = NewTree()
        ' Right-click on the root, then "new folder"; the '/' typed is dropped by the dialog
        Raise(tree, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(tree.Nodes(0), MouseButtons.Right, 1, 0, 0))
        Answer(DialogResult.OK, "Pis/tes")
        CType(StartTests.Member(tree, "ToolStripMenuItemRootNewFolder"), ToolStripMenuItem).PerformClick()
        Dim folder As String = Path.Combine(_dir, "Pistes")
        ' Joining every directory below _dir with commas must give exactly the one new folder,
        ' with the slash removed from its name.
        Assert.Equal(folder, String.Join(",", Directory.GetDirectories(_dir, "*", SearchOption.AllDirectories)))
        ' The second tree was never refreshed, so the new folder reached it from the first.
        Assert.Equal({folder}, other.GetFolders(_dir))
        ' The file is written straight to disk, past every tree, so the other tree shows it only
        ' after F5 on its root.
        File.WriteAllText(Path.Combine(folder, "outside.map"), "")
        other.SelectedNode = other.Nodes(0)
        Raise(other, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal({Path.Combine(folder, "outside.map")}, other.GetFiles(_dir))
    End Sub

    <Fact>
    Public Sub F2RenameKeepsTheExtensionAndTheMapButtonFollows()
        Dim map As New MapFile(NewMap(_dir, "a"))
        Dim tree As TreeViewExplorerMapFile = NewTree()
        Dim button As New ToolStripButtonExplorerMap With {.RootDirectory = _dir, .SelectedFile = map}
        ' The button holds the same MapFile instance, so the rename through the tree must update
        ' the button as well.
        tree.SelectedFile = map.Path
        Answer(DialogResult.OK, "b.txt")
        Raise(tree, "OnKeyDown", New KeyEventArgs(Keys.F2))
        ' b.map is the only file left, so a.map was renamed and its extension kept although
        ' "b.txt" was typed.
        Assert.Equal(Path.Combine(_dir, "b.map"), String.Join(",", Directory.GetFiles(_dir)))
        Assert.Equal(Path.Combine(_dir, "b.map"), button.SelectedFile.Path)
        Assert.Equal({Path.Combine(_dir, "b.map")}, tree.GetFiles(_dir))
    End Sub

    <Fact>
    Public Sub F2RenameConfirmingTheShownNameOfADottedFileKeepsIt()
        Dim dotted As String = Path.Combine(_dir, "run.v2.map")
        File.WriteAllText(dotted, "")
        Dim tree As TreeViewExplorerMapFile = NewTree()
        tree.SelectedFile = dotted
        ' "run.v2" is confirmed as shown, then the message that a file can't take its own name
        Dim answer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler answer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList().ForEach(Sub(f) f.DialogResult = DialogResult.OK)
        Raise(tree, "OnKeyDown", New KeyEventArgs(Keys.F2))
        answer.Dispose()
        ' The dotted file keeps its name, and no other file appears.
        Assert.Equal(dotted, String.Join(",", Directory.GetFiles(_dir)))
    End Sub

    <Fact>
    Public Sub SelectedFileIsFoundBelowARootEndingWithASeparatorAndIsEmptyOnceItsFileIsGone()
        Dim map As String = NewMap(_dir, "a")
        ' Unlike NewTree, this root ends with a separator, and the file must still be matched
        ' below it.
        Dim tree As New TreeViewExplorerMapFile With {.FileFilter = "*.map", .RootDirectory = _dir & Path.DirectorySeparatorChar}
        tree.SelectedFile = map
        Assert.Equal(map, tree.SelectedFile)
        File.Delete(map)
        Raise(tree, "OnKeyDown", New KeyEventArgs(Keys.F5))
        ' After F5 rebuilds the tree without the file, the selection reads back as an empty
        ' string.
        Assert.Equal("", tree.SelectedFile)
    End Sub

    <Fact>
    Public Sub ProgressNodeTextClearedCanBeSetAgain()
        ' The private ProgressBar is held As Object, so its Text is set late-bound.
        Dim bar As Object = GetType(TreeNodeWithProgress).GetField("ProgressBar", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(New TreeNodeWithProgress("run"))
        bar.Text = Nothing
        bar.Text = "50 %"
        Assert.Equal("50 %", bar.Text)
    End Sub

    <Fact>
    Public Sub MapButtonAnnouncesADifferentMapSetInItOnce()
        Dim a As New MapFile(NewMap(_dir, "a")), b As New MapFile(NewMap(_dir, "b"))
        Dim button As New ToolStripButtonExplorerMap With {.RootDirectory = _dir, .SelectedFile = a}, seen As New List(Of MapFile)
        AddHandler button.SelectedMapChanged, Sub(s, value) seen.Add(value)
        button.SelectedFile = b
        ' Setting the same instance again must not raise the event a second time, so Single finds
        ' one entry, and Same checks that it is the very map set.
        button.SelectedFile = b
        Assert.Same(b, seen.Single())
    End Sub

    <Fact>
    Public Sub DeleteKeySendsTheMapToTheTrashAndTheTrackManagerDropsIt()
        ' Under Mono the trash follows the freedesktop layout below XDG_DATA_HOME, which puts
        ' trashed files in _dir/Trash/files.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", _dir) ' where the trash is under Mono
        Dim mapPath As String = NewMap(StartTests.GlobalPath("MAP_PATH"), Guid.NewGuid().ToString("N"))
        Dim form As Form1 = StartTests.StartForm()
        Dim panel As Object = StartTests.Member(form, "PanelTrackManager1")
        Dim tree As TreeViewExplorerMapFile = StartTests.Member(panel, "TreeViewExplorerMapFile1")
        tree.Nodes(0).Expand()
        ' Nodes are looked up by key, which is the file name with its extension; expanding the
        ' root fills them first.
        tree.SelectedNode = tree.Nodes(0).Nodes(Path.GetFileName(mapPath)) ' as a click does
        Assert.Equal(mapPath, panel.SelectedMapFile.Path)
        Answer(DialogResult.Yes)
        Raise(tree, "OnKeyDown", New KeyEventArgs(Keys.Delete))
        Assert.True(File.Exists(Path.Combine(_dir, "Trash", "files", Path.GetFileName(mapPath))))
        Assert.False(File.Exists(mapPath))
        Assert.Null(panel.SelectedMapFile)
        form.Close()
        ' Without FOF_ALLOWUNDO (Shift held) the element is deleted for good
        FileOperationAPIWrapper.Delete(Directory.CreateDirectory(Path.Combine(_dir, "gone")).FullName, FileOperationFlags.FOF_NOCONFIRMATION)
        ' Only Trash is left in _dir, so "gone" was removed without a copy going to the trash.
        Assert.Equal({"Trash"}, Directory.GetDirectories(_dir).Select(Function(d) Path.GetFileName(d)))
    End Sub

    <Fact>
    Public Sub DraggingAMapIntoAFolderRelinksItsRecordingsAndTheTrackManagerFollows()
        Dim name As String = Guid.NewGuid().ToString("N")
        Dim mapPath As String = NewMap(StartTests.GlobalPath("MAP_PATH"), name)
        Dim folder As String = Directory.CreateDirectory(Path.Combine(StartTests.GlobalPath("MAP_PATH"), name & "-folder")).FullName
        ' A recording is made in the device folder. Its map field, the fifth value written, holds
        ' the map's bare name relative to the map folder.
        Dim recording As String = Path.Combine(Directory.CreateDirectory(Path.Combine(StartTests.GlobalPath("REMOTE_DEVICE_PATH"), name)).FullName, "run.ra1")
        Using w As New BinaryWriter(File.Create(recording))
            w.Write("RA1") : w.Write("1.0.0.0") : w.Write(0) : w.Write(0) : w.Write(name) : w.Write(CByte(0)) : w.Write("") : w.Write(0.0) : w.Write(False)
        End Using
        Dim form As Form1 = StartTests.StartForm()
        Dim panel As Object = StartTests.Member(form, "PanelTrackManager1")
        Dim tree As TreeViewExplorerMapFile = StartTests.Member(panel, "TreeViewExplorerMapFile1")
        tree.Nodes(0).Expand()
        tree.SelectedNode = tree.Nodes(0).Nodes(Path.GetFileName(mapPath)) ' as a click does
        ' Lets the tree lay out the expanded nodes so that the target's Bounds are real before
        ' they become screen coordinates.
        Application.DoEvents()
        Dim target As TreeNode = tree.Nodes(0).Nodes(name & "-folder")
        Dim at As Point = tree.PointToScreen(New Point(target.Bounds.X + 2, target.Bounds.Y + 2))
        ' Me_DragDrop is called directly with the selected node as the dragged data, dropped two
        ' pixels inside the target folder's node.
        tree.Me_DragDrop(tree, New DragEventArgs(New DataObject(tree.SelectedNode), 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move))
        Dim moved As String = Path.Combine(folder, name & ".map")
        Assert.True(File.Exists(moved))
        Assert.Equal(moved, panel.SelectedMapFile.Path)
        ' Form1 relinks the recordings on a thread of its own
        Dim relinked As String = Path.Combine(name & "-folder", name)
        ' Polls the recording up to 50 times at 100 ms, about 5 s, while the relink runs.
        For i As Integer = 1 To 50
            If Ra1File_v2.GetMapPath(recording) = relinked Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(relinked, Ra1File_v2.GetMapPath(recording))
        ' Closing with unsaved changes asks whether to save, so No is queued before Close.
        If panel.FileModified() Then Answer(DialogResult.No) ' the track manager's own save question
        form.Close()
    End Sub

    <Fact>
    Public Sub MovingAMapWhileTheDeviceFolderIsMissingKeepsTheProgramRunning()
        Dim name As String = Guid.NewGuid().ToString("N")
        NewMap(StartTests.GlobalPath("MAP_PATH"), name)
        Dim folder As String = Directory.CreateDirectory(Path.Combine(StartTests.GlobalPath("MAP_PATH"), name & "-folder")).FullName
        Dim form As Form1 = StartTests.StartForm()
        Dim tree As TreeViewExplorerMapFile = StartTests.Member(StartTests.Member(form, "PanelTrackManager1"), "TreeViewExplorerMapFile1")
        Dim devices As String = StartTests.GlobalPath("REMOTE_DEVICE_PATH")
        ' The device folder is moved away so the relink after the drop finds none.
        Directory.Move(devices, _dir & "-devices")
        tree.Nodes(0).Expand()
        Application.DoEvents()
        Dim target As TreeNode = tree.Nodes(0).Nodes(name & "-folder")
        Dim at As Point = tree.PointToScreen(New Point(target.Bounds.X + 2, target.Bounds.Y + 2))
        tree.Me_DragDrop(tree, New DragEventArgs(New DataObject(tree.Nodes(0).Nodes(name & ".map")), 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move))
        ' The relink thread finds no device folder; the program goes on
        Threading.Thread.Sleep(1000)
        ' The folder is put back before the assertion, so later tests still find it.
        Directory.Move(_dir & "-devices", devices)
        Assert.True(File.Exists(Path.Combine(folder, name & ".map")))
        form.Close()
    End Sub

    <Fact>
    Public Sub MapButtonFollowsShowFileExtension_AndAFailedUpdateKeepsItsNoneItemAndLayout()
        NewMap(_dir, "a")
        Dim button As New ToolStripButtonExplorerMap With {.RootDirectory = _dir}
        Dim items As ToolStripItemCollection = button.DropDown.Items
        ' The menu lists the localised "None" item, an item with empty text, then one item per map
        ' without its extension.
        Assert.Equal({ResourceManager.GetText("map", "map_none"), "", "a"}, items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        button.ShowFileExtension = True
        Assert.Equal("a.map", items(2).Text)
        ' An empty filter can't be searched: the update stops but the menu keeps its "None" item
        button.FileFilter = ""
        Assert.Equal(ResourceManager.GetText("map", "map_none"), items(0).Text)
        NewMap(_dir, "b")
        button.FileFilter = "*.map"
        ' Restoring the filter with a second map present rebuilds the list; b below a shows the
        ' layout was redone after the failed update.
        Assert.True(items(3).Bounds.Top > items(2).Bounds.Top, "b laid out below a")
    End Sub

    <Fact>
    Public Sub FileSystemMonitorReportsOutsideChanges()
        ' A ConcurrentQueue can be added to from any thread the monitor's events come on.
        Dim seen As New Concurrent.ConcurrentQueue(Of String)
        Dim monitor As New FileSystemMonitor With {.Path = _dir}
        AddHandler monitor.Created, Sub(s, p) seen.Enqueue("created " & Path.GetFileName(p))
        AddHandler monitor.Removed, Sub(s, p) seen.Enqueue("removed " & Path.GetFileName(p))
        AddHandler monitor.Moved, Sub(s, a, b) seen.Enqueue("moved " & Path.GetFileName(a) & " " & Path.GetFileName(b))
        AddHandler monitor.FileModified, Sub(s, p) seen.Enqueue("modified " & Path.GetFileName(p))
        monitor.SynchronizingObject = Nothing ' starts the reports
        ' Resets the queue and runs the action. It then waits up to 40 × 100 ms for as many events
        ' as expected, plus 300 ms so that extra events show too. Both lists are compared sorted,
        ' so their order doesn't matter.
        Dim expect = Sub(action As Action, events As String())
                         ' The handlers capture the variable, not the queue, so after this
                         ' assignment they fill the new queue.
                         seen = New Concurrent.ConcurrentQueue(Of String)
                         action()
                         For i As Integer = 1 To 40
                             If seen.Count >= events.Length Then Exit For
                             Threading.Thread.Sleep(100)
                         Next
                         Threading.Thread.Sleep(300)
                         Assert.Equal(events.OrderBy(Function(x) x), seen.OrderBy(Function(x) x))
                     End Sub
        ' Writing a new file with content gives two reports: its creation and its change.
        expect(Sub() File.WriteAllText(Path.Combine(_dir, "a.map"), "x"), {"created a.map", "modified a.map"})
        expect(Sub() Directory.CreateDirectory(Path.Combine(_dir, "sub")), {"created sub"})
        ' A move into the subfolder is one report carrying both paths, not a removal and a
        ' creation.
        expect(Sub() File.Move(Path.Combine(_dir, "a.map"), Path.Combine(_dir, "sub", "a.map")), {"moved a.map a.map"})
        expect(Sub() File.Delete(Path.Combine(_dir, "sub", "a.map")), {"removed a.map"})
    End Sub
End Class
