' A panel that loads a motion recording (Ra1File), matches it to a map file, and shows lap timing
' results, a speed label and a trace on a map control. Data flows through a chain of property
' setters: SelectedMotionFile resolves a map and assigns SelectedMapFile, which works out the
' usable chrono types and assigns SelectedChronoType, which computes the results and feeds
' ChronoResults, the grid and the map. Saving writes the chosen map and chrono type back into the
' recording, and FileModified compares exactly those two values to decide whether a save is
' needed. Show and Hide add and remove the keyboard shortcuts, so they act only while the panel is
' shown. Option Compare Text makes the = and <> string comparisons in this file ignore case, but
' String.Equals calls stay case-sensitive.
Option Compare Text

Public Class PanelDataPerf
#Region "Constructor"
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub
#End Region

#Region "Declarations"
    ''' <summary>
    ''' Keeps the last open and save folders in the config file, under section "DIR" with keys
    ''' "Open3DMS" and "Save3DMS".
    ''' </summary>
    Private _privateProfile As New PrivateProfile(GlobalDefinition.CONFIG_FILE_PATH)

    ''' <summary>
    ''' The dialogs are fields, so the open dialog's FileName survives between calls; OnSaveAs reads
    ''' it to choose a fallback folder.
    ''' </summary>
    Private _dialogOpenMotionFile As OpenFileDialog = New OpenFileDialog()
    Private _dialogSaveMotionFile As SaveFileDialog = New SaveFileDialog()

    ''' <summary>
    ''' Show raises Showing before it sets the shortcuts and shows the base control, and raises
    ''' Showed afterwards.
    ''' </summary>
    Public Event Showing(sender As Object)
    Public Event Showed(sender As Object)
#End Region

#Region "Component Events"
    ''' <summary>
    ''' Sets the localized texts and wires the handlers, then runs the setter chain once with no
    ''' file so every control starts in its "nothing loaded" state.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Local resource
        ToolStripMenuItemFile.Text = ResourceManager.GetText("menu", "file")
        ToolStripMenuItemFileOpen.Text = ResourceManager.GetText("file_system", "open")
        ToolStripMenuItemFileSave.Text = ResourceManager.GetText("file_system", "save")
        ToolStripMenuItemFileSaveAs.Text = ResourceManager.GetText("file_system", "save_as")
        ToolStripMenuItemFileSaveToFavourites.Text = ResourceManager.GetText("file_system", "save_to_favourites")
        ToolStripMenuItemFileExit.Text = ResourceManager.GetText("menu", "exit")
        ToolStripMenuItemHelp.Text = ResourceManager.GetText("menu", "help")

        ToolStripButtonExplorerMap1.Text = ResourceManager.GetText("map", "map_selection")
        ToolStripButtonExplorerMap1.ToolTipText = ResourceManager.GetText("map", "map_selection_tip")

        ToolStripButtonChronoType1.Text = ResourceManager.GetText("chrono", "chrono_selection")
        ToolStripButtonChronoType1.ToolTipText = ResourceManager.GetText("chrono", "chrono_selection_tip")

        'Events
        AddHandler VisibleChanged, AddressOf PanelDataPerf_VisibleChanged

        AddHandler ToolStripButtonExplorerMap1.SelectedMapChanged, AddressOf ToolStripButtonExplorerMap1_SelectedMapChanged
        AddHandler ToolStripButtonChronoType1.SelectedChronoTypeChanged, AddressOf ToolStripButtonChronoType1_SelectedChronoTypeChanged

        ToolStripMenuItemFileSave.Visible = False
        ' Assigning through the property rather than the field runs the setter, which disables the
        ' toolbar and menu items and clears the map and chrono display.
        SelectedMotionFile = Nothing
    End Sub

    ''' <summary>
    ''' The PanelTitle setter only touches the parent form while the panel is visible, so a title
    ''' set while hidden is copied here when the panel appears.
    ''' </summary>
    Private Sub PanelDataPerf_VisibleChanged(sender As Object, e As System.EventArgs)
        If Visible And ParentForm IsNot Nothing Then
            ParentForm.Text = PanelTitle
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the splitter sizes the top pane to the grid's full height.
    ''' </summary>
    Private Sub SplitPanelVertical2_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SplitPanelVertical2.MouseDoubleClick
        SplitPanelVertical2.SplitterDistance = DataGridViewChrono1.GetFullHeight
    End Sub

    Private Sub SplitPanelHorizontal1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SplitPanelHorizontal1.MouseDoubleClick
        ' Double-clicking the splitter sizes the left pane to the explorer tree's full width.
        SplitPanelHorizontal1.SplitterDistance = TreeViewExplorerMotionFile1.GetFullWidth
    End Sub
#End Region

#Region "Properties"
    Private _panelTitle As String = Application.ProductName
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property PanelTitle As String
        Get
            Return _panelTitle
        End Get
        Private Set(value As String)
            ' TimerMonitor assigns the title on every tick; this early return skips rewriting
            ' ParentForm.Text when nothing changed. Under Option Compare Text, a change in letter
            ' case alone also counts as equal.
            If _panelTitle = value Then
                Return
            End If
            _panelTitle = value
            If Visible And ParentForm IsNot Nothing Then
                ParentForm.Text = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the loaded recording; its setter drives the whole display.
    ''' </summary>
    Private _selectedMotionFile As Ra1File = Nothing
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property SelectedMotionFile As Ra1File
        Get
            Return _selectedMotionFile
        End Get
        Set(value As Ra1File)
            ' The field is stored first because the SelectedMapFile and SelectedChronoType
            ' setters, called below, read SelectedMotionFile and must see the new file.
            _selectedMotionFile = value
            Dim foundMapFile As MapFile = Nothing

            ' Stays 0 when no file is loaded, or when an exception is thrown before MaxSpeed is
            ' read.
            Dim maxSpeed As Double = 0
            If value IsNot Nothing Then
                Try
                    value.FlagNew = False

                    'Map
                    If Not value.MapPath.Equals(GlobalDefinition.NONE_MAP_ID) Then
                        Dim fullMapFilePath As String = MapFile.MakeFullMapFilePath(GlobalDefinition.MAP_PATH, value.MapPath)
                        If IO.File.Exists(fullMapFilePath) Then
                            foundMapFile = New MapFile(fullMapFilePath)
                        Else
                            ' When the stored map file is gone from MAP_PATH, the map whose
                            ' position is closest to the average coordinate of the recording's
                            ' acquisitions is used instead.
                            Dim averageCoordinate As Gps.GeoCoordinate = DataAcq.GetAverageCoordinate(value.DataAcqList)
                            foundMapFile = MapFile.GetCloserMapFile(GlobalDefinition.MAP_PATH, averageCoordinate)
                        End If
                    End If

                    'Chrono
                    maxSpeed = value.MaxSpeed

                Catch ex As Exception
                    Log.WriteLine("SelectedMotionFile Exception : " & ex.Message)
                End Try
            End If

            ' The map is assigned before the map button is updated. If setting SelectedFile raises
            ' SelectedMapChanged, that handler sees the same reference and returns without
            ' recomputing.
            SelectedMapFile = foundMapFile
            If value IsNot Nothing Then
                ToolStripButtonExplorerMap1.SelectedFile = foundMapFile
            Else
                ToolStripButtonExplorerMap1.ClearSelection()
            End If

            LabelMaxSpeed1.Value = maxSpeed

            ' Every enabled state below follows one rule: enabled only while a recording is
            ' loaded.
            ToolStripPerf.Enabled = value IsNot Nothing
            ToolStripMenuItemFileSave.Enabled = value IsNot Nothing
            ToolStripMenuItemFileSaveAs.Enabled = value IsNot Nothing
            ToolStripMenuItemFileSaveToFavourites.Enabled = value IsNot Nothing

            ToolStripButtonExplorerMap1.Enabled = value IsNot Nothing
            ToolStripButtonChronoType1.Enabled = value IsNot Nothing
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the current map; its setter recomputes the available chrono types and the
    ''' results.
    ''' </summary>
    Private _selectedMapFile As MapFile = Nothing
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property SelectedMapFile As MapFile
        Get
            Return _selectedMapFile
        End Get
        Set(value As MapFile)
            _selectedMapFile = value
            ' Every map-control change up to ResumeUpdate(True) sits inside one suspend/resume
            ' pair. That includes the changes made by the SelectedChronoType setter, which is
            ' always called here, even with an unchanged value, so the results are recomputed for
            ' the new map.
            BoxMapDataPerf1.SuspendUpdate()

            Dim availableChronoTypes As ChronoType = ChronoType.None
            Dim selectChronoType As ChronoType = ChronoType.None
            ' Magnetic is available only when the recording has magnetic chronos and the map has
            ' magnetic markers. GPS is available only when the recording has acquisitions and the
            ' map has GPS markers. The type stored in the file wins if it is available, with GPS
            ' tested first; otherwise GPS is preferred, then Magnetic. For example, with both
            ' available and Magnetic stored, the first mask has no GPS bit and the second keeps
            ' Magnetic. With nothing stored, GPS is picked.
            If SelectedMotionFile IsNot Nothing And value IsNot Nothing Then
                'Compute available chrono
                If SelectedMotionFile.MagneticChronoList.Count > 0 And value.MarkerMagneticCount > 0 Then
                    availableChronoTypes = availableChronoTypes Or ChronoType.Magnetic
                End If
                If SelectedMotionFile.DataAcqList.Count > 0 And value.MarkerGpsList.Count > 0 Then
                    availableChronoTypes = availableChronoTypes Or ChronoType.GPS
                End If

                'Get chrono type
                If availableChronoTypes And SelectedMotionFile.ChronoType And ChronoType.GPS Then
                    selectChronoType = ChronoType.GPS
                ElseIf availableChronoTypes And SelectedMotionFile.ChronoType And ChronoType.Magnetic Then
                    selectChronoType = ChronoType.Magnetic

                ElseIf availableChronoTypes And ChronoType.GPS Then
                    selectChronoType = ChronoType.GPS
                ElseIf availableChronoTypes And ChronoType.Magnetic Then
                    selectChronoType = ChronoType.Magnetic
                End If
            End If

            'Map
            BoxMapDataPerf1.GeoScale = 1.0
            ' The track geometry comes from the map; with no map the track is removed and the
            ' orientation reset to 0. GeoScale is reset to 1.0 in both cases.
            If value IsNot Nothing Then
                BoxMapDataPerf1.Orientation = value.TrackOrientation
                BoxMapDataPerf1.TrackWidth = value.TrackWidth
                BoxMapDataPerf1.TrackCoordinateList = value.TrackCoordinateList
            Else
                BoxMapDataPerf1.TrackCoordinateList = Nothing
                BoxMapDataPerf1.Orientation = 0
            End If

            'Update chrono results
            SelectedChronoType = selectChronoType

            'Toolstripbutton
            ToolStripButtonChronoType1.BeginEdit()
            ' Both values are set between BeginEdit and EndEdit. If the button then reports a
            ' chrono change, SelectedChronoType already holds the same value and the handler
            ' returns early.
            ToolStripButtonChronoType1.AvailableChronoTypes = availableChronoTypes
            ToolStripButtonChronoType1.SelectedChronoType = selectChronoType
            ToolStripButtonChronoType1.EndEdit()
            ' Hidden only when a recording is loaded but no map was found. It stays visible with
            ' no recording, and with both a recording and a map.
            ToolStripButtonChronoType1.Visible = SelectedMotionFile Is Nothing Or value IsNot Nothing

            BoxMapDataPerf1.ResumeUpdate(True)
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the active chrono type; its setter computes the results for the current
    ''' file and map.
    ''' </summary>
    Private _selectedChronoType As ChronoType = ChronoType.None
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private Property SelectedChronoType As ChronoType
        Get
            Return _selectedChronoType
        End Get
        Set(value As ChronoType)
            _selectedChronoType = value

            ' Results stay Nothing when there is no file or map, when the type is None, or when a
            ' calculation throws. The ChronoResults setter then replaces Nothing with an empty
            ' result set.
            Dim results As ChronoResults = Nothing
            Dim gpsMarkerList As List(Of GpsMarker) = Nothing
            Try
                If SelectedMotionFile IsNot Nothing And SelectedMapFile IsNot Nothing Then
                    Select Case value
                        Case ChronoType.GPS
                            ' GPS timing uses the map's GPS markers, the recording's acquisitions,
                            ' the track width and GPS_PRECISION. The markers are also handed to
                            ' the map control so they are drawn.
                            results = ChronoGpsCalculation.GetResults(SelectedMapFile.MarkerGpsList, SelectedMotionFile.DataAcqList, SelectedMapFile.TrackWidth, GlobalDefinition.GPS_PRECISION)
                            gpsMarkerList = SelectedMapFile.MarkerGpsList

                        Case ChronoType.Magnetic
                            ' Magnetic timing uses only the map's marker count and start index
                            ' plus the recording's magnetic chrono list. No GPS markers are drawn.
                            results = ChronoMagneticCalculation.GetResults(SelectedMapFile.MarkerMagneticCount, SelectedMapFile.MarkerMagneticStartIndex, SelectedMotionFile.MagneticChronoList)
                        Case Else

                    End Select
                End If
            Catch ex As Exception
                'DO NOTHING
            End Try

            'Monitor lap #1
            BoxMapDataPerf1.MarkerGpsList = gpsMarkerList

            'Result
            Me.ChronoResults = results

            'Show trace
            If value = ChronoType.None Then
                ' With no chrono type, the whole acquisition list is drawn as the trace, or the
                ' map is cleared when no file is loaded. For the other types the trace is not
                ' changed here; selecting a lap in the grid sets it.
                If SelectedMotionFile IsNot Nothing Then
                    BoxMapDataPerf1.TraceMotionMeasurementList = SelectedMotionFile.DataAcqList
                Else
                    BoxMapDataPerf1.Clear()
                End If
            End If
        End Set
    End Property

    Private _chronoResults As ChronoResults = Nothing
    Private Property ChronoResults As ChronoResults
        Get
            Return _chronoResults
        End Get
        Set(value As ChronoResults)
            ' Nothing becomes an empty result set, so the label and the grid always receive an
            ' object and GetIdealTime can be called.
            If value Is Nothing Then
                value = New ChronoResults
            End If
            _chronoResults = value

            LabelIdealTime1.Value = value.GetIdealTime

            DataGridViewChrono1.Results = value
        End Set
    End Property
#End Region

    Private Sub ToolStripButtonExplorerMap1_SelectedMapChanged(sender As Object, value As MapFile)
        ' This compares references, so a different MapFile instance of the same file still
        ' reassigns the map and recomputes the results.
        If SelectedMapFile Is value Then
            Return
        End If

        SelectedMapFile = value
    End Sub

    Private Sub ToolStripButtonChronoType1_SelectedChronoTypeChanged(sender As Object, value As ChronoType)
        ' Skips the recomputation when the button reports the type that is already active.
        If SelectedChronoType = value Then
            Return
        End If
        SelectedChronoType = value
    End Sub

#Region "ToolStripMenuItemHandler Events"
    Private Sub ToolStripMenuItemOpenFile_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemFileOpen.Click
        Try
            _dialogOpenMotionFile.Title = ResourceManager.GetText("file_system", "open")
            ' Defaults to an empty folder when no open folder has been remembered yet.
            _dialogOpenMotionFile.InitialDirectory = _privateProfile.GetString("DIR", "Open3DMS", String.Empty)
            _dialogOpenMotionFile.Filter = ResourceManager.GetText("file_system", "galronex_file_filter", "|*.rmz;*.ra1")
            _dialogOpenMotionFile.FileName = String.Empty

            If _dialogOpenMotionFile.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If
            ' The folder is remembered as soon as the user confirms, even if loading fails
            ' afterwards.
            _privateProfile.WriteString("DIR", "Open3DMS", IO.Path.GetDirectoryName(_dialogOpenMotionFile.FileName))

            ' The previous file is checked for unsaved changes only after a new file was picked,
            ' and before the new file replaces it.
            CheckSaveChange()

            Try
                ' If loading throws, the selection is cleared, which disables the toolbar, and the
                ' error is shown. The outer Catch silently absorbs failures of the dialog or the
                ' profile.
                SelectedMotionFile = New Ra1File(_dialogOpenMotionFile.FileName)
            Catch ex As Exception
                SelectedMotionFile = Nothing
                MessageBox.Show(Me, ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Sub

    Private Sub ToolStripMenuItemSaveFile_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemFileSave.Click
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        ' A missing path means the recording was never written or was removed, so the user is
        ' asked where to save it.
        If IO.File.Exists(SelectedMotionFile.Path) Then
            OnSave(SelectedMotionFile.Path)
        Else
            SelectSaveMotionFileDestination()
        End If
    End Sub

    Private Sub ToolStripMenuItemSaveAs_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemFileSaveAs.Click
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        OnSaveAs(SelectedMotionFile.Name)
    End Sub

    Private Sub ToolStripMenuItemSaveAsMy_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemFileSaveToFavourites.Click
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        OnSaveAsMy(SelectedMotionFile.Name)
    End Sub
#End Region

#Region "TreeViewExplorerMotionFile Events"
    Private Sub TreeViewExplorerMotionFile1_SelectedFileChanged(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.SelectedFileChanged
        Try
            ' Paths that are not existing files, such as folders, are ignored.
            If Not IO.File.Exists(path) Then
                Return
            End If

            ' Reselecting the current file does nothing. If TimerMonitor pushing the current path
            ' into the tree raises this event, it stops here. This comparison is case-sensitive.
            If SelectedMotionFile IsNot Nothing AndAlso SelectedMotionFile.Path.Equals(path) Then
                Return
            End If

            CheckSaveChange()

            Try
                ' Same sequence as the Open menu: offer to save the old file, then load. A load
                ' failure clears the selection and shows the message.
                SelectedMotionFile = New Ra1File(path)
            Catch ex As Exception
                SelectedMotionFile = Nothing
                MessageBox.Show(Me, ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Sub

    Private Sub TreeViewExplorerMotionFile1_ElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.ElementRemoved
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        ' When the current file's path PathContains the removed element, the recording is dropped
        ' and the panel returns to its empty state.
        If SelectedMotionFile.Path.PathContains(path) Then
            SelectedMotionFile = Nothing
        End If
    End Sub


    Private Sub TreeViewExplorerMotionFile1_FileSystemFileModified(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemFileModified
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        If SelectedMotionFile.Path.PathEquals(path) Then
            Try
                ' The changed file is read into a separate object; only VideoPath and VideoOffset
                ' are copied into the loaded recording, so the map and chrono choices in memory
                ' are kept. A read failure leaves everything unchanged.
                Dim fileInfo As New Ra1File(path)
                If Not SelectedMotionFile.Equals(fileInfo) Then
                    SelectedMotionFile.VideoPath = fileInfo.VideoPath
                    SelectedMotionFile.VideoOffset = fileInfo.VideoOffset
                End If
            Catch ex As Exception
                'DO NOTHING
            End Try
        End If
    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementCreated(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemElementCreated
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        If SelectedMotionFile.Path.PathContains(path) Then
        End If
    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementMoved(sender As Object, oldPath As String, newPath As String) Handles TreeViewExplorerMotionFile1.FileSystemElementMoved
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        ' The path is rewritten so later saves, the title and the tree selection follow the moved
        ' file.
        If SelectedMotionFile.Path.PathContains(oldPath) Then
            SelectedMotionFile.Path = SelectedMotionFile.Path.ReplaceCaseInsensitive(oldPath, newPath)
        End If
    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemElementRemoved
        If SelectedMotionFile Is Nothing Then
            Return
        End If

        If SelectedMotionFile.Path.PathContains(path) Then
        End If
    End Sub

#End Region

#Region "DataGridViewChrono Events"
    Private Sub DataGridViewChrono1_SelectedLapChanged(sender As Object, startTimestamp As UInt32, endTimestamp As UInt32) Handles DataGridViewChrono1.SelectedLapChanged
        Try
            If SelectedMotionFile Is Nothing Then
                Return
            End If

            'Extract selected lap trace
            Dim traceMotionMeasurementList As New List(Of DataAcq)
            For Each motionMeasure As DataAcq In SelectedMotionFile.DataAcqList
                ' Both ends are inclusive: for start 1000 and end 2000, timestamps 1000 and 2000
                ' are kept and 999 is dropped. Each kept sample is rebuilt as a new DataAcq with
                ' speed, acceleration and angle as Single, and the new list is drawn as the trace.
                If motionMeasure.Timestamp >= startTimestamp And motionMeasure.Timestamp <= endTimestamp Then
                    Dim traceMeasure As New DataAcq(motionMeasure.Timestamp, motionMeasure.Coordinate, CSng(motionMeasure.Speed), CSng(motionMeasure.Accel))
                    traceMeasure.Angle = CSng(motionMeasure.Angle)
                    traceMotionMeasurementList.Add(traceMeasure)
                End If
            Next

            BoxMapDataPerf1.TraceMotionMeasurementList = traceMotionMeasurementList

        Catch ex As Exception
            Trace.WriteLine("PanelPerformance1_SelectedLapChanged: " & ex.Message)
        End Try
    End Sub
#End Region

    Private Sub TimerMonitor_Tick(sender As Object, e As System.EventArgs) Handles TimerMonitor.Tick
        ' Runs on each timer tick. The title shows the file name, with a trailing "*" when the
        ' file is not on disk, and the tree's selection follows the loaded file. With no file,
        ' both are reset.
        If SelectedMotionFile IsNot Nothing AndAlso SelectedMotionFile.Path IsNot String.Empty Then
            PanelTitle = Application.ProductName + " - " + If(IO.File.Exists(SelectedMotionFile.Path), SelectedMotionFile.Name, SelectedMotionFile.Name + "*")
            TreeViewExplorerMotionFile1.SelectedFile = SelectedMotionFile.Path
        Else
            PanelTitle = Application.ProductName
            TreeViewExplorerMotionFile1.SelectedFile = String.Empty
        End If
    End Sub

#Region "Save"
    Private Sub SelectSaveMotionFileDestination()
        ' Offers Save As or save to favourites; any other answer leaves the recording unsaved.
        Select Case DialogSelectMotionFileDestination.ShowDialog(Me, ResourceManager.GetText("file_system", "file_save_question", SelectedMotionFile.Name), Application.ProductName)
            Case DialogSelectMotionFileDestinationResult.SaveAs
                OnSaveAs(SelectedMotionFile.Name)
            Case DialogSelectMotionFileDestinationResult.SaveAsMy
                OnSaveAsMy(SelectedMotionFile.Name)
        End Select
    End Sub

    Protected Sub OnSave(path As String)
        Try
            If SelectedMotionFile Is Nothing Then
                Return
            End If

            ' The current map (as a path short relative to MAP_PATH, or NONE_MAP_ID) and the
            ' toolbar's chrono type are written into the recording before saving. These are the
            ' two values FileModified compares.
            SelectedMotionFile.MapPath = If(SelectedMapFile IsNot Nothing, MapFile.MakeShortMapFilePath(GlobalDefinition.MAP_PATH, SelectedMapFile.Path), GlobalDefinition.NONE_MAP_ID)
            SelectedMotionFile.ChronoType = CByte(ToolStripButtonChronoType1.SelectedChronoType)

            Dim fileAlreadyExists As Boolean = False
            ' Existence is checked before SaveAs creates the file, so the internal monitor is told
            ' correctly whether the path was modified or created.
            If IO.File.Exists(path) Then
                fileAlreadyExists = True
            End If

            'SAVE!
            SelectedMotionFile.SaveAs(path)

            If fileAlreadyExists Then
                FileSystemInternalMonitor.Monitor1.ElementModified(path)
            Else
                FileSystemInternalMonitor.Monitor1.ElementCreated(path)
            End If


        Catch ex As Exception
            ' Any save failure shows an error naming the target file without its extension.
            MessageBox.Show(Me, ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(path)), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Protected Sub OnSaveAs(fileName As String)
        Try
            _dialogSaveMotionFile.Title = ResourceManager.GetText("file_system", "save_as")
            ' With no remembered save folder, the folder of the last file opened by the dialog is
            ' the initial directory (none when no file was opened by it).
            _dialogSaveMotionFile.InitialDirectory = _privateProfile.GetString("DIR", "Save3DMS", If(_dialogOpenMotionFile.FileName = String.Empty, String.Empty, IO.Path.GetDirectoryName(_dialogOpenMotionFile.FileName)))
            ' Unlike the open dialog, only the .ra1 pattern is offered.
            _dialogSaveMotionFile.Filter = ResourceManager.GetText("file_system", "galronex_file_filter", "|*.ra1")
            _dialogSaveMotionFile.FileName = fileName

            ' On OK the folder is remembered and the file written; Cancel does nothing.
            If _dialogSaveMotionFile.ShowDialog(Me) = DialogResult.OK Then
                _privateProfile.WriteString("DIR", "Save3DMS", IO.Path.GetDirectoryName(_dialogSaveMotionFile.FileName))
                OnSave(_dialogSaveMotionFile.FileName)
            End If
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Sub

    Protected Sub OnSaveAsMy(fileName As String)
        Try
            Dim selectedFile As String

            'MY FOLDER
            Do
                ' The proposal is rebuilt from the original fileName on each pass, forced to .ra1,
                ' placed in the favourites folder and passed through Utils.FileAutoRename. After a
                ' clash the dialog therefore proposes that name again, not the one the user typed.
                selectedFile = IO.Path.Combine(GlobalDefinition.REMOTE_DEVICE_FAVOURITES_PATH, IO.Path.ChangeExtension(fileName, ".ra1"))
                selectedFile = Utils.FileAutoRename(selectedFile)

                'FILE
                Dim nameNoExtension As String = IO.Path.GetFileNameWithoutExtension(selectedFile)

                ' The dialog edits nameNoExtension in place; any result other than OK leaves
                ' without saving.
                If DialogExplorerCreateNew.ShowDialog(Me, ResourceManager.GetText("file_system", "save_to_favourites"), nameNoExtension) <> DialogResult.OK Then
                    Return
                End If

                ' The file name is rebuilt from nameNoExtension after the dialog. If that file exists,
                ' an error is shown and the dialog opens again; Cancel leaves without saving.
                selectedFile = IO.Path.Combine(IO.Path.GetDirectoryName(selectedFile), IO.Path.ChangeExtension(nameNoExtension, ".ra1"))
                If IO.File.Exists(selectedFile) Then
                    MessageBox.Show(Me, ResourceManager.GetText("file_system", "save_file_error_info", nameNoExtension) + vbCrLf + ResourceManager.GetText("file_system", "file_already_exits_info"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Exit Do
                End If
            Loop

            ' Reached only after the user confirmed a name that does not exist yet in the
            ' favourites folder.
            OnSave(selectedFile)
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Sub
#End Region

    '** GENERIC METHODS Hide/Show

#Region "Access"
    Public Shadows Sub Show()
        ' The shortcuts are assigned only while the panel is shown; Hide sets every one of them
        ' back to Keys.None.
        RaiseEvent Showing(Me)

        'ADD SHORTCUT
        ToolStripMenuItemFileOpen.ShortcutKeys = Keys.Control Or Keys.O
        ' Ctrl+S, Ctrl+Shift+S and Ctrl+Alt+S are distinct combinations, so Save, Save As and Save
        ' to favourites do not collide.
        ToolStripMenuItemFileSave.ShortcutKeys = Keys.Control Or Keys.S
        ToolStripMenuItemFileSaveAs.ShortcutKeys = Keys.Control Or Keys.S Or Keys.Shift
        ToolStripMenuItemFileSaveToFavourites.ShortcutKeys = Keys.Alt Or Keys.Control Or Keys.S

        '**TREEVIEW
        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderDelete.ShortcutKeys = Keys.Delete
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileDelete.ShortcutKeys = Keys.Delete

        ' Show is declared Shadows, so a call made through a base-class reference reaches
        ' MyBase.Show directly and skips the shortcut setup and both events.
        MyBase.Show()

        RaiseEvent Showed(Me)
    End Sub

    ''' <summary>
    ''' Mirrors Show: the menu and tree shortcuts are cleared before hiding.
    ''' </summary>
    Public Shadows Sub Hide()
        'REMOVE SHORTCUT
        ToolStripMenuItemFileOpen.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSave.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSaveAs.ShortcutKeys = Keys.None
        ToolStripMenuItemFileSaveToFavourites.ShortcutKeys = Keys.None

        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderRename.ShortcutKeys = Keys.None
        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderDelete.ShortcutKeys = Keys.None
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileRename.ShortcutKeys = Keys.None
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileDelete.ShortcutKeys = Keys.None

        MyBase.Hide()
    End Sub
#End Region

#Region "Save and Close"
    ''' <summary>
    ''' Check if current data perf was modified from the file
    ''' </summary>
    Public Function FileModified() As Boolean
        ' Returns False with no recording loaded. Returns True when its file is missing on disk.
        ' Otherwise it reports whether the stored map or chrono type differs from the current map
        ' or the toolbar's type. Any exception yields False.
        Try
            If SelectedMotionFile Is Nothing Then
                Return False
            End If

            'File deleted by putting in trash
            If Not IO.File.Exists(SelectedMotionFile.Path) Then
                Return True
            End If

            Dim modified As Boolean = False
            ' The map path comparison is case-sensitive.
            modified = modified Or Not SelectedMotionFile.MapPath.Equals(If(SelectedMapFile IsNot Nothing, MapFile.MakeShortMapFilePath(GlobalDefinition.MAP_PATH, SelectedMapFile.Path), GlobalDefinition.NONE_MAP_ID))
            modified = modified Or Not SelectedMotionFile.ChronoType = CByte(ToolStripButtonChronoType1.SelectedChronoType)

            Return modified
        Catch ex As Exception
            'DO NOTHING
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Save and ask for user input for the new file name if required
    ''' </summary>
    Public Sub CheckSaveChange()
        ' FileModified returns False with no recording loaded, so SelectedMotionFile is
        ' non-Nothing past this point.
        If Not FileModified() Then
            Return
        End If

        ' An existing file is overwritten without a prompt; only a missing file brings up the
        ' destination dialog.
        If IO.File.Exists(SelectedMotionFile.Path) Then
            OnSave(SelectedMotionFile.Path)
        Else
            SelectSaveMotionFileDestination()
        End If
    End Sub

    ''' <summary>
    ''' Check if file was modified and propose to save results. Do not save automatically
    ''' </summary>
    Public Sub Close()
        ' Nothing happens when there are no changes; the panel is neither shown, hidden nor
        ' cleared.
        If Not FileModified() Then
            Return
        End If

        'ask for saving
        Show()

        ' The panel is shown first, raising Showing, so the user can see it during any save
        ' prompt. FileModified is then evaluated again inside CheckSaveChange.
        CheckSaveChange()
    End Sub
#End Region
End Class
