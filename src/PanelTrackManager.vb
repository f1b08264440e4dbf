' Manages one selected map at a time: it is loaded from the explorer tree, the open dialog or a
' KML, RA1 or NMEA import, and shown in the map box through four tool strips. The SelectedMapFile
' setter is the single path that pushes a map's values into the strips and the view. OnSave pulls
' the strips' values back into the map and writes it, and FileModified compares the strips against
' the map to detect unsaved edits. Every path that replaces the selection by user action calls
' CheckSaveChange first. A timer keeps the window title and the tree selection in step with the
' current map. Option Compare Text makes the `=` and `<>` string comparisons in this class ignore
' case.
Option Compare Text

Imports System.IO
Imports Gps

Partial Public Class PanelTrackManager

    ''' <summary>
    ''' Remembers the last folder of each dialog in the "DIR" section, under the keys OpenMap,
    ''' ImportGoogle, Import3DMS, ImportNMEA and SaveMap.
    ''' </summary>
    Private _privateProfile As New PrivateProfile(GlobalDefinition.CONFIG_FILE_PATH)

    ''' <summary>
    ''' The dialogs live as long as the panel, so their FileName survives between calls. OnSaveAs
    ''' reads the open dialog's last file to pick a default folder.
    ''' </summary>
    Private _dialogOpenMapFile As New OpenFileDialog
    ''' <summary>
    ''' Shared by all three imports; their error messages read its FileName, which is reset to empty
    ''' before each dialog is shown.
    ''' </summary>
    Private _dialogImportMapFile As New OpenFileDialog
    Private _dialogSaveMapFile As New SaveFileDialog

    Private _toolStripMap1 As ToolStripMap
    Private _toolStripMarkerGPS1 As ToolStripMarkerGPS
    Private _toolStripMarkerMagnetic1 As ToolStripMarkerMagnetic
    Private _toolStripTrack1 As ToolStripTrack

    ''' <summary>
    ''' Backing field only. Assign through SelectedMapFile so the strips and the view are reloaded.
    ''' </summary>
    Private _selectedMapFile As MapFile = Nothing

    Public Event Showing(ByVal sender As Object)
    Public Event Showed(ByVal sender As Object)
    ''' <summary>
    ''' Starts as the product name. The monitor timer rewrites it with the map name.
    ''' </summary>
    Private _panelTitle As String = Application.ProductName

    Private Sub Me_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Menu captions come from the localized text table at load time, not from the designer.
        ToolStripMenuItemFile.Text = GetText("menu", "file")

        ToolStripMenuItemFileOpen.Text = GetText("file_system", "open")
        ToolStripMenuItemFileSave.Text = GetText("file_system", "save")
        ToolStripMenuItemFileSaveAs.Text = GetText("file_system", "save_as")
        ToolStripMenuItemFileSaveToMyMaps.Text = GetText("file_system", "save_to_my_maps")

        ToolStripMenuItemFileImport.Text = GetText("file_system", "import")
        ToolStripMenuItemFileImportGoogle.Text = GetText("import", "import_google_earth")
        ToolStripMenuItemFileImport3dms.Text = GetText("import", "import_galronex")
        ToolStripMenuItemFileImportNmea.Text = GetText("import", "import_Nmea")

        ToolStripMenuItemFileExit.Text = GetText("menu", "exit")
        ToolStripMenuItemHelp.Text = GetText("menu", "help")

        ' Pushes PanelTitle onto the parent form whenever the panel becomes visible, which covers
        ' title changes made while it was hidden.
        AddHandler VisibleChanged, AddressOf PanelTrackManager_VisibleChanged


        ' The map and GPS strips are bound to the map box at construction. The magnetic and track
        ' strips are not, and reach the view only through this class.
        _toolStripMap1 = New ToolStripMap(BoxMapTrackManager1)
        _toolStripMarkerGPS1 = New ToolStripMarkerGPS(BoxMapTrackManager1)
        _toolStripMarkerMagnetic1 = New ToolStripMarkerMagnetic
        _toolStripTrack1 = New ToolStripTrack

        ' Windows puts each joined strip first in the row and Mono last, so they are joined in the
        ' order they show. Under Mono a shown strip resized while the panel places it is drawn at
        ' 0,0, so they are sized (or hidden) first.
        For Each strip As ToolStrip In {_toolStripMarkerMagnetic1, _toolStripMarkerGPS1, _toolStripMap1} : strip.Width = strip.PreferredSize.Width : Next
        _toolStripTrack1.Visible = False
        ToolStripContainer1.TopToolStripPanel.Join(_toolStripMap1)
        ToolStripContainer1.TopToolStripPanel.Join(_toolStripMarkerGPS1)
        ToolStripContainer1.TopToolStripPanel.Join(_toolStripMarkerMagnetic1)
        ToolStripContainer1.TopToolStripPanel.Join(_toolStripTrack1)

        ' These strip events are forwarded to the map box, so edits show live. The handlers ignore
        ' them while no map is selected.
        AddHandler _toolStripMap1.TrackWidthChanged, AddressOf ToolStripMap1_TrackWidthChanged
        AddHandler _toolStripMap1.TrackOrientationChanged, AddressOf ToolStripMap1_TrackOrientationChanged

        AddHandler _toolStripTrack1.TrackCoordinateListChanged, AddressOf ToolStripTrack1_TrackCoordinateListChanged

        ' Runs the setter's empty branch, so every strip and save item starts disabled and the
        ' track strip hidden.
        SelectedMapFile = Nothing


    End Sub

    Private Sub PanelTrackManager_VisibleChanged(sender As Object, e As System.EventArgs)
        If Visible And Not ParentForm Is Nothing Then
            ParentForm.Text = PanelTitle
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the splitter sizes the left pane to the tree's full width.
    ''' </summary>
    Private Sub SplitPanelHorizontal1_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles SplitPanelHorizontal1.MouseDoubleClick
        SplitPanelHorizontal1.SplitterDistance = TreeViewExplorerMapFile1.GetFullWidth()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property PanelTitle() As String
        Get
            Return _panelTitle
        End Get
        Set(ByVal value As String)
            ' Under Option Compare Text a value that differs only in letter case counts as equal,
            ' so it leaves the title as it is. Because equal values exit here, the timer's
            ' repeated assignments do not rewrite the form text on every tick.
            If _panelTitle = value Then Exit Property
            _panelTitle = value

            ' When the panel is hidden or not on a form, only the field changes. VisibleChanged
            ' applies it later.
            If Visible And Not ParentForm Is Nothing Then
                ParentForm.Text = value
            End If
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property SelectedMapFile() As MapFile
        Get
            Return _selectedMapFile
        End Get
        Set(ByVal value As MapFile)
            ' The field is set before the Try so the SelectedMapFile reads below see the new map.
            ' SuspendUpdate and ResumeUpdate(True) bracket all changes, so the map box is redrawn
            ' once, with the scale reset to 1.
            _selectedMapFile = value
            BoxMapTrackManager1.SuspendUpdate()
            BoxMapTrackManager1.GeoScale = 1
            Try
                ' The magnetic, map and track strips are cleared before loading. This way a map
                ' that fails halfway through does not keep the previous map's values.
                _toolStripMap1.Clear()
                _toolStripMarkerMagnetic1.Clear()
                _toolStripTrack1.Clear()

                If Not SelectedMapFile Is Nothing Then
                    _toolStripMarkerMagnetic1.MarkerMagneticCount = SelectedMapFile.MarkerMagneticCount
                    _toolStripMarkerMagnetic1.MarkerMagneticStartIndex = SelectedMapFile.MarkerMagneticStartIndex
                    _toolStripMarkerMagnetic1.Enabled = True

                    ' The strips hold the editable values. The view is then fed from the strips,
                    ' not the map, so later edits flow strip to view through the event handlers.
                    _toolStripMap1.TrackWidth = SelectedMapFile.TrackWidth
                    _toolStripMap1.TrackOrientation = SelectedMapFile.TrackOrientation

                    _toolStripTrack1.TrackCoordinateList = SelectedMapFile.TrackCoordinateList

                    ' Only a track with valid bounds is drawn and enables the map and GPS strips.
                    ' The magnetic strip is enabled even without a track.
                    If value.TrackCoordinateBounds.Valid Then
                        BoxMapTrackManager1.Orientation = _toolStripMap1.TrackOrientation
                        BoxMapTrackManager1.TrackWidth = _toolStripMap1.TrackWidth
                        BoxMapTrackManager1.TrackCoordinateList = _toolStripTrack1.TrackCoordinateList
                        _toolStripMap1.Enabled = True
                        BoxMapTrackManager1.MarkerGpsList = SelectedMapFile.MarkerGpsList
                        _toolStripMarkerGPS1.Enabled = True

                    End If

                    ' Save items are enabled for any selected map, even one with no track, such as
                    ' a KML import without traces.
                    ToolStripMenuItemFileSave.Enabled = True
                    ToolStripMenuItemFileSaveAs.Enabled = True
                    ToolStripMenuItemFileSaveToMyMaps.Enabled = True

                End If

            Catch ex As Exception
                ' Any failure while filling the strips drops the selection. The checks after the
                ' Try then disable everything.
                _selectedMapFile = Nothing
            End Try

            ' This covers both an explicit Nothing and a failure while loading, leaving every
            ' strip and save item disabled. A map without a track (KML with no trace) only
            ' empties the view, so neither the view nor OnSave keeps the previous map's markers.
            If SelectedMapFile Is Nothing OrElse Not SelectedMapFile.TrackCoordinateBounds.Valid Then
                BoxMapTrackManager1.TrackCoordinateList = Nothing
                BoxMapTrackManager1.MarkerGpsList = Nothing
                _toolStripMap1.Enabled = False
                _toolStripMarkerGPS1.Enabled = False
            End If
            If SelectedMapFile Is Nothing Then
                _toolStripMarkerMagnetic1.Enabled = False
                _toolStripTrack1.Visible = False
                ToolStripMenuItemFileSave.Enabled = False
                ToolStripMenuItemFileSaveAs.Enabled = False
                ToolStripMenuItemFileSaveToMyMaps.Enabled = False
            End If


            ' The True argument asks for the deferred redraw covering every change made since
            ' SuspendUpdate.
            BoxMapTrackManager1.ResumeUpdate(True)

        End Set
    End Property

    ''' <summary>
    ''' When the selected file changes on disk, it is reloaded only if its content differs from the
    ''' map in memory. The reload goes through the setter, which replaces the strips' values with
    ''' the file's, with no save prompt.
    ''' </summary>
    Private Sub TreeViewExplorerMapFile1_FileSystemFileModified(sender As Object, path As String) Handles TreeViewExplorerMapFile1.FileSystemFileModified

        If SelectedMapFile Is Nothing Then Exit Sub

        If SelectedMapFile.Path.PathEquals(path) Then
            ' MapFile.Equals decides whether a reload is needed.
            Dim map1 As New MapFile(path)
            If Not SelectedMapFile.Equals(map1) Then SelectedMapFile = map1
        End If
    End Sub

    Private Sub TreeViewExplorerMapFile1_FileSystemElementCreated(sender As Object, path As String) Handles TreeViewExplorerMapFile1.FileSystemElementCreated


        If SelectedMapFile Is Nothing Then Exit Sub
        If SelectedMapFile.Path.PathContains(path) Then
        End If

    End Sub

    ''' <summary>
    ''' Only the map's Path is rewritten. The setter is not run, so the strips keep any unsaved
    ''' edits after a move or rename.
    ''' </summary>
    Private Sub TreeViewExplorerMapFile1_FileSystemElementMoved(sender As Object, oldPath As String, newPath As String) Handles TreeViewExplorerMapFile1.FileSystemElementMoved

        If SelectedMapFile Is Nothing Then Exit Sub

        If SelectedMapFile.Path.PathContains(oldPath) Then
            SelectedMapFile.Path = SelectedMapFile.Path.ReplaceCaseInsensitive(oldPath, newPath)
        End If

    End Sub

    Private Sub TreeViewExplorerMapFile1_FileSystemElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMapFile1.FileSystemElementRemoved

        If SelectedMapFile Is Nothing Then Exit Sub

        If SelectedMapFile.Path.PathContains(path) Then
        End If

    End Sub
    ''' <summary>
    ''' Removing the selected element, or one whose path PathContains matches, clears the selection
    ''' through the setter without a save prompt.
    ''' </summary>
    Private Sub TreeViewExplorerMapFile1_ElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMapFile1.ElementRemoved

        If SelectedMapFile Is Nothing Then Exit Sub
        If SelectedMapFile.Path.PathContains(path) Then
            SelectedMapFile = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fires when the tree selection moves to a file. A path that no longer exists, or the current
    ''' map's own path, does nothing. String.Equals is an ordinal, case-sensitive compare,
    ''' unaffected by Option Compare Text.
    ''' </summary>
    Private Sub TreeViewExplorerMapFile1_SelectedFileChanged(sender As System.Object, path As String) Handles TreeViewExplorerMapFile1.SelectedFileChanged
        Try
            If Not IO.File.Exists(path) Then Exit Sub
            If (Not SelectedMapFile Is Nothing) AndAlso SelectedMapFile.Path.Equals(path) Then Exit Sub

            'UNSAVE'
            CheckSaveChange()


            Try
                Me.SelectedMapFile = New MapFile(path)
                ' A saved .map opens with no track filter and the track strip hidden. The imports
                ' instead show the strip with a low filter.
                _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterNone
                _toolStripTrack1.Visible = False
            Catch ex As Exception
                ' A failed load leaves no selection and shows the localized error with the file
                ' name. The outer Try swallows anything else.
                SelectedMapFile = Nothing
                MessageBox.Show(Me, GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(path)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The dialog starts in the last folder used for opening, or the dialog's default when none is
    ''' stored.
    ''' </summary>
    Private Sub ToolStripMenuItemOpenFile_Click(sender As Object, e As System.EventArgs) Handles ToolStripMenuItemFileOpen.Click
        Try

            _dialogOpenMapFile.Title = GetText("file_system", "open")
            _dialogOpenMapFile.InitialDirectory = _privateProfile.GetString("DIR", "OpenMap", String.Empty)
            _dialogOpenMapFile.Filter = GetText("file_system", "map_file_filter", "|*.map")
            _dialogOpenMapFile.FileName = String.Empty

            If _dialogOpenMapFile.ShowDialog(Me) = DialogResult.OK Then

                ' The folder is remembered as soon as the dialog is confirmed, even if the map
                ' then fails to load.
                _privateProfile.WriteString("DIR", "OpenMap", Path.GetDirectoryName(_dialogOpenMapFile.FileName))

                'UNSAVE'
                CheckSaveChange()

                Try
                    Me.SelectedMapFile = New MapFile(_dialogOpenMapFile.FileName)
                    _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterNone
                    _toolStripTrack1.Visible = False

                Catch ex As Exception
                    SelectedMapFile = Nothing
                    MessageBox.Show(Me, GetText("file_system", "open_file_error_info", Path.GetFileNameWithoutExtension(_dialogOpenMapFile.FileName)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a new, pathless MapFile from a KML file. Having no file on disk, it shows with "*" in
    ''' the title, counts as modified, and is routed to the destination chooser on save.
    ''' </summary>
    Private Sub ToolStripMenuItemImportGoogle_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileImportGoogle.Click
        Try

            _dialogImportMapFile.Title = GetText("file_system", "import")
            _dialogImportMapFile.InitialDirectory = _privateProfile.GetString("DIR", "ImportGoogle", String.Empty)
            _dialogImportMapFile.Filter = GetText("file_system", "google_earth_file_filter", "|*.kml")
            _dialogImportMapFile.FileName = String.Empty

            If _dialogImportMapFile.ShowDialog(Me) = DialogResult.OK Then

                _privateProfile.WriteString("DIR", "ImportGoogle", Path.GetDirectoryName(_dialogImportMapFile.FileName))

                'UNSAVE'
                CheckSaveChange()

                Dim map1 As New MapFile
                Dim kml1 As New KmlFile(_dialogImportMapFile.FileName)

                map1.Name = kml1.Name

                ' Only the first trace is imported. For a KML with 3 traces, the user is told that
                ' trace 0 is used and the other 2 are dropped. Markers are taken only when at
                ' least one trace exists.
                If kml1.TraceList.Count > 0 Then

                    If kml1.TraceList.Count > 1 Then
                        MessageBox.Show(Me, GetText("import", "kml_multiple_trace_info", kml1.TraceList(0).Name), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    map1.TrackCoordinateList = kml1.TraceList(0).CoordinateList
                    map1.MarkerGpsList = kml1.MarkerList

                End If

                Me.SelectedMapFile = map1

                ' An imported track opens with a low filter and the track strip visible, so it can
                ' be thinned before saving.
                If SelectedMapFile.TrackCoordinateBounds.Valid Then
                    _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterLow
                    _toolStripTrack1.Visible = True
                End If

            End If

        Catch ex As Exception
            ' Any failure, including a parse error in KmlFile, clears the selection and names the
            ' chosen file in the error message.
            SelectedMapFile = Nothing
            MessageBox.Show(Me, GetText("file_system", "import_file_error_info", Path.GetFileName(_dialogImportMapFile.FileName)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Imports an RA1 acquisition file as a track with no markers.
    ''' </summary>
    Private Sub ToolStripMenuItemImport3DMS_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileImport3dms.Click
        Try
            _dialogImportMapFile.Title = GetText("file_system", "import")
            _dialogImportMapFile.InitialDirectory = _privateProfile.GetString("DIR", "Import3DMS", String.Empty)
            _dialogImportMapFile.Filter = GetText("file_system", "galronex_file_filter", "|*.ra1")
            _dialogImportMapFile.FileName = String.Empty

            If _dialogImportMapFile.ShowDialog(Me) = DialogResult.OK Then

                _privateProfile.WriteString("DIR", "Import3DMS", Path.GetDirectoryName(_dialogImportMapFile.FileName))

                'UNSAVE'
                CheckSaveChange()

                Dim map1 As New MapFile
                ' Parse errors are reported with the exception's own message, not the localized
                ' text. Exit Sub skips the selection step.
                Try
                    Dim ra1 As New Ra1File_v2(_dialogImportMapFile.FileName)
                    map1.Name = ra1.Name
                    ' The track is built from the file's acquisition records by
                    ' DataAcq.GetCoordinateList.
                    map1.TrackCoordinateList = DataAcq.GetCoordinateList(ra1.DataAcqList)

                Catch ex As Exception
                    SelectedMapFile = Nothing
                    MessageBox.Show(Me, ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End Try

                Me.SelectedMapFile = map1

                If SelectedMapFile.TrackCoordinateBounds.Valid Then
                    _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterLow
                    _toolStripTrack1.Visible = True
                End If

            End If

        Catch ex As Exception
            SelectedMapFile = Nothing
            MessageBox.Show(Me, GetText("file_system", "import_file_error_info", Path.GetFileName(_dialogImportMapFile.FileName)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Imports an NMEA log as a track with no markers. The default filter adds an all-files entry,
    ''' so logs with other extensions can be picked.
    ''' </summary>
    Private Sub ToolStripMenuItemImportNMEA_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileImportNmea.Click
        Try

            _dialogImportMapFile.Title = GetText("file_system", "import")
            _dialogImportMapFile.InitialDirectory = _privateProfile.GetString("DIR", "ImportNMEA", String.Empty)
            _dialogImportMapFile.Filter = GetText("file_system", "nmea_file_filter", "|*.nmea;*.ubx;*.txt|Tous les fichiers|*.*")
            _dialogImportMapFile.FileName = String.Empty

            If _dialogImportMapFile.ShowDialog(Me) = DialogResult.OK Then

                _privateProfile.WriteString("DIR", "ImportNMEA", Path.GetDirectoryName(_dialogImportMapFile.FileName))

                'UNSAVE'
                CheckSaveChange()

                Dim map1 As New MapFile
                Dim nmea1 As New NmeaFile(_dialogImportMapFile.FileName)

                map1.Name = nmea1.Name
                map1.TrackCoordinateList = nmea1.CoordinateList
                Me.SelectedMapFile = map1

                If SelectedMapFile.TrackCoordinateBounds.Valid Then
                    _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterLow
                    _toolStripTrack1.Visible = True
                End If

            End If

        Catch ex As Exception
            SelectedMapFile = Nothing
            MessageBox.Show(Me, GetText("file_system", "import_file_error_info", Path.GetFileName(_dialogImportMapFile.FileName)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A map that already exists on disk is overwritten in place. A new or imported map goes to the
    ''' destination chooser instead.
    ''' </summary>
    Private Sub ToolStripMenuItemSaveFile_Click(sender As Object, e As System.EventArgs) Handles ToolStripMenuItemFileSave.Click

        If SelectedMapFile Is Nothing Then Exit Sub

        If File.Exists(SelectedMapFile.Path) Then
            OnSave(Me.SelectedMapFile.Path)
        Else
            SelectSaveMapFileDestination()
        End If

    End Sub

    ''' <summary>
    ''' Proposes the map's name as the file name in the save dialog.
    ''' </summary>
    Private Sub ToolStripMenuItemSaveAsFile_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileSaveAs.Click
        If SelectedMapFile Is Nothing Then Exit Sub
        OnSaveAs(SelectedMapFile.Name)
    End Sub

    ''' <summary>
    ''' Saves into the maps folder under a name the user confirms.
    ''' </summary>
    Private Sub ToolStripMenuItemSaveAsMy_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileSaveToMyMaps.Click
        If SelectedMapFile Is Nothing Then Exit Sub
        OnSaveAsMy(SelectedMapFile.Name)
    End Sub


    ''' <summary>
    ''' Strip edits reach the map box only while a map is selected. The map itself is updated only
    ''' by OnSave.
    ''' </summary>
    Private Sub ToolStripMap1_TrackWidthChanged(Value As Double)
        If SelectedMapFile Is Nothing Then Exit Sub
        BoxMapTrackManager1.TrackWidth = Value
    End Sub

    Private Sub ToolStripMap1_TrackOrientationChanged(Value As Integer)
        If SelectedMapFile Is Nothing Then Exit Sub
        BoxMapTrackManager1.Orientation = Value
    End Sub

    Private Sub ToolStripTrack1_TrackCoordinateListChanged(Value As System.Collections.Generic.List(Of Gps.GeoCoordinate))
        If SelectedMapFile Is Nothing Then Exit Sub
        BoxMapTrackManager1.TrackCoordinateList = Value

    End Sub

    ''' <summary>
    ''' The asterisk marks a map with no file at its path (imported, not yet saved, or deleted), not
    ''' one with unsaved edits. For a new map named Track1 the title reads "&lt;product&gt; -
    ''' Track1*". The tree selection follows the current map's path.
    ''' </summary>
    Private Sub TimerMonitor_Tick(sender As System.Object, e As System.EventArgs) Handles TimerMonitor.Tick
        If SelectedMapFile IsNot Nothing AndAlso SelectedMapFile.Path IsNot String.Empty Then
            PanelTitle = Application.ProductName & " - " & If(File.Exists(SelectedMapFile.Path), SelectedMapFile.Name, SelectedMapFile.Name & "*")
            TreeViewExplorerMapFile1.SelectedFile = SelectedMapFile.Path
        Else
            PanelTitle = Application.ProductName
            TreeViewExplorerMapFile1.SelectedFile = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Shows a chooser for where to save. A result other than SaveAs or SaveAsMy saves nothing.
    ''' </summary>
    Private Sub SelectSaveMapFileDestination()

        Select Case DialogSelectMapFileDestination.ShowDialog(Me, GetText("file_system", "file_save_question", SelectedMapFile.Name), Application.ProductName)

            Case DialogSelectMapFileDestinationResult.SaveAs
                OnSaveAs(Me.SelectedMapFile.Name)

            Case DialogSelectMapFileDestinationResult.SaveAsMy
                OnSaveAsMy(Me.SelectedMapFile.Name)

        End Select

    End Sub


    ''' <summary>
    ''' Copies the strips' current values into the selected map, writes it to path, then notifies
    ''' the internal file monitor. Errors are shown with the file name and not rethrown.
    ''' </summary>
    Protected Sub OnSave(path As String)
        Try
            If Me.SelectedMapFile Is Nothing Then Exit Sub

            Me.SelectedMapFile.TrackWidth = _toolStripMap1.TrackWidth
            Me.SelectedMapFile.TrackOrientation = _toolStripMap1.TrackOrientation

            ' The track list goes to the map and back to the strip, so both hold the list the map
            ' now keeps. The filter is reset and the strip hidden, since the filtered track is now
            ' the saved one.
            Me.SelectedMapFile.TrackCoordinateList = _toolStripTrack1.TrackCoordinateList
            _toolStripTrack1.TrackCoordinateList = SelectedMapFile.TrackCoordinateList

            _toolStripTrack1.FilterLevel = TrackFilterLevel.TrackFilterNone
            _toolStripTrack1.Visible = False

            Me.SelectedMapFile.MarkerMagneticCount = _toolStripMarkerMagnetic1.MarkerMagneticCount
            Me.SelectedMapFile.MarkerMagneticStartIndex = _toolStripMarkerMagnetic1.MarkerMagneticStartIndex

            ' GPS markers are read from the map box, not from a strip, because the GPS strip edits
            ' the box directly.
            Me.SelectedMapFile.MarkerGpsList = BoxMapTrackManager1.MarkerGpsList

            ' Existence is checked before SaveAs creates the file. This lets the monitor be told
            ' "modified" for an overwrite and "created" for a new file.
            Dim exist As Boolean = False
            If File.Exists(path) Then exist = True
            Me.SelectedMapFile.SaveAs(path)

            If exist Then
                FileSystemInternalMonitor.Monitor1.ElementModified(path)
            Else
                FileSystemInternalMonitor.Monitor1.ElementCreated(path)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(path)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Lets the user pick any .map destination, then saves there through OnSave. Cancelling or any
    ''' exception does nothing.
    ''' </summary>
    Protected Sub OnSaveAs(fileName As String)
        Try

            _dialogSaveMapFile.Title = GetText("file_system", "save_as")
            ' With no remembered save folder, the folder of the last map opened by the dialog.
            _dialogSaveMapFile.InitialDirectory = _privateProfile.GetString("DIR", "SaveMap", If(_dialogOpenMapFile.FileName = String.Empty, String.Empty, Path.GetDirectoryName(_dialogOpenMapFile.FileName)))
            _dialogSaveMapFile.Filter = GetText("file_system", "map_file_filter", "|*.map")
            _dialogSaveMapFile.FileName = fileName

            If _dialogSaveMapFile.ShowDialog(Me) = DialogResult.OK Then
                _privateProfile.WriteString("DIR", "SaveMap", Path.GetDirectoryName(_dialogSaveMapFile.FileName))

                OnSave(_dialogSaveMapFile.FileName)

            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Saves into MAP_PATH under a name the user confirms. The loop repeats until the name is free
    ''' or the user cancels, and each pass starts again from the fileName argument.
    ''' </summary>
    Protected Sub OnSaveAsMy(fileName As String)
        Try

            Do While True

                ' For a fileName of "Field", this proposes MAP_PATH\Field.map. FileAutoRename then
                ' turns it into a free name when that one is taken.
                Dim pathName As String = IO.Path.Combine(MAP_PATH, IO.Path.ChangeExtension(fileName, ".map"))
                pathName = Utils.FileAutoRename(pathName)
                Dim newName As String = Path.GetFileNameWithoutExtension(pathName)

                If DialogExplorerCreateNew.ShowDialog(Me, GetText("file_system", "save_to_my_maps"), newName) <> DialogResult.OK Then Exit Sub

                ' Only the file name is replaced: the folder stays MAP_PATH and the extension is
                ' forced to .map. For example, "North" becomes MAP_PATH\North.map.
                pathName = Path.Combine(Path.GetDirectoryName(pathName), Path.ChangeExtension(newName, ".map"))

                If Not File.Exists(pathName) Then
                    OnSave(pathName)
                    Exit Sub
                End If

                MessageBox.Show(Me, GetText("file_system", "save_file_error_info", newName) & vbCrLf & GetText("file_system", "file_already_exits_info"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Loop

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' The keyboard shortcuts are set here and cleared in Hide, so they act only while this panel
    ''' is shown. Showing is raised before the base Show and Showed after it.
    ''' </summary>
    Public Overloads Sub Show()
        RaiseEvent Showing(Me)

        ToolStripMenuItemFileOpen.ShortcutKeys = Keys.Control Or Keys.O
        ToolStripMenuItemFileSave.ShortcutKeys = Keys.Control Or Keys.S
        ToolStripMenuItemFileSaveAs.ShortcutKeys = Keys.Control Or Keys.Shift Or Keys.S
        ToolStripMenuItemFileSaveToMyMaps.ShortcutKeys = Keys.Control Or Keys.Alt Or Keys.S

        TreeViewExplorerMapFile1.ToolStripMenuItemFolderRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMapFile1.ToolStripMenuItemFolderDelete.ShortcutKeys = Keys.Delete
        TreeViewExplorerMapFile1.ToolStripMenuItemFileRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMapFile1.ToolStripMenuItemFileDelete.ShortcutKeys = Keys.Delete

        MyBase.Show()
        RaiseEvent Showed(Me)
    End Sub
    Public Overloads Sub Hide()

        ToolStripMenuItemFileOpen.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSave.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSaveAs.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSaveToMyMaps.ShortcutKeys = Keys.None

        TreeViewExplorerMapFile1.ToolStripMenuItemFolderRename.ShortcutKeys = Keys.None
        TreeViewExplorerMapFile1.ToolStripMenuItemFolderDelete.ShortcutKeys = Keys.None
        TreeViewExplorerMapFile1.ToolStripMenuItemFileRename.ShortcutKeys = Keys.None
        TreeViewExplorerMapFile1.ToolStripMenuItemFileDelete.ShortcutKeys = Keys.None

        MyBase.Hide()

    End Sub

    ''' <summary>
    ''' Returns False with no selection, and True when the map has no file on disk. Otherwise it
    ''' returns True when any strip value or marker differs from the map. Any exception during the
    ''' comparison yields False.
    ''' </summary>
    Public Function FileModified() As Boolean
        Try
            If SelectedMapFile Is Nothing Then Return False 'nothing to save
            If Not File.Exists(SelectedMapFile.Path) Then Return True

            Dim result As Boolean = False

            result = result Or (SelectedMapFile.TrackWidth <> _toolStripMap1.TrackWidth)
            result = result Or (SelectedMapFile.TrackOrientation <> _toolStripMap1.TrackOrientation)

            result = result Or (SelectedMapFile.MarkerMagneticCount <> _toolStripMarkerMagnetic1.MarkerMagneticCount)
            result = result Or (SelectedMapFile.MarkerMagneticStartIndex <> _toolStripMarkerMagnetic1.MarkerMagneticStartIndex)

            ' The comparers make the comparison element by element by value, so the same lists in
            ' a different order count as modified.
            result = result Or (Not SelectedMapFile.TrackCoordinateList.SequenceEqual(_toolStripTrack1.TrackCoordinateList, New Gps.GeoCoordinateEqualityComparer))
            result = result Or (Not SelectedMapFile.MarkerGpsList.SequenceEqual(BoxMapTrackManager1.MarkerGpsList, New GpsMarkerEqualityComparer))

            Return result
        Catch ex As Exception

        End Try
        Return False

    End Function

    ''' <summary>
    ''' Offers to save unsaved edits before the selection is replaced. For a file on disk the user
    ''' is asked Yes or No, and No drops the edits. For a map with no file, the destination chooser
    ''' opens at once.
    ''' </summary>
    Public Sub CheckSaveChange()

        If Not Me.FileModified Then Exit Sub

        If File.Exists(SelectedMapFile.Path) Then

            If MessageBox.Show(Me, GetText("file_system", "file_save_changes_question", SelectedMapFile.Name), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                OnSave(SelectedMapFile.Path)
            End If

        Else
            Me.SelectSaveMapFileDestination()
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when nothing is unsaved. Otherwise it shows the panel before asking, so the
    ''' prompt comes with this panel active. The panel is not hidden afterwards.
    ''' </summary>
    Public Sub Close()
        If Not Me.FileModified Then Exit Sub
        Me.Show()
        Me.CheckSaveChange()
    End Sub

End Class
