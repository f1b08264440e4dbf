' Shows a recorded motion file (Ra1File) alongside its video, with overlaid gauges driven by the
' recorded samples, and lets the user pick a map, a chrono type and a video, then save them back
' into the file. Choosing a motion file cascades through the property setters: the motion file
' sets the map, the map sets the chrono type, the chrono type computes the lap results, and the
' video file starts playback and the gauge timer. While media plays, GaugeUpdateTimer turns the
' video time, shifted by the SynchroVideo1 offset, into a sample index and feeds low-pass-filtered
' values to each gauge and to the horizon dialog. Gauge layout and the last-used folders are kept
' in the private profile. Unsaved changes are detected by comparing the file's stored fields with
' the current controls, and the user is prompted before a file is replaced or the panel closes.
Option Compare Text

Imports System.IO
Imports System.ComponentModel

Imports System.Math

Public Class PanelVideoPerf

#Region "Constants"

    ''' <summary> Durée d'affichage du playerbar (en ms) </summary>
    Private Const PLAYER_BAR_SHOW_DURATION As Int16 = 2000

#End Region

#Region "Private attributes"

    ''' <summary>
    ''' Profile backing the remembered dialog folders (section "DIR") and the per-gauge settings,
    ''' which are keyed by the gauge's full type name.
    ''' </summary>
    Private _privateProfile As New PrivateProfile(GlobalDefinition.CONFIG_FILE_PATH)
    Private _dialogVideoRecordSettings As DialogVideoEncodingSettings = New DialogVideoEncodingSettings
    Private _dialogVideoRecordProgress As DialogConversionProgress = New DialogConversionProgress

    Private _dialogHorizon As DialogHorizon = New DialogHorizon

    Private _dialogOverlayPicture As DialogOverlayPicture = New DialogOverlayPicture

    ''' <summary>
    ''' Dialog instances are kept for the panel's lifetime, so FileName and InitialDirectory carry
    ''' over between uses; OnSaveAs reads _dialogOpenMotionFile.FileName for its fallback folder.
    ''' </summary>
    Private _dialogOpenVideoFile As OpenFileDialog = New OpenFileDialog
    Private _dialogOpenMotionFile As OpenFileDialog = New OpenFileDialog
    Private _dialogSaveMotionFile As SaveFileDialog = New SaveFileDialog

    ''' <summary>
    ''' Encoder whose FrameChanged, ProgressChanged and Completed events are wired in Me_Load and
    ''' update the overlay and progress dialogs.
    ''' </summary>
    Private _videoEncoding As VideoEncoding = New VideoEncoding

    Private _fullScreen As Boolean = False
    ''' <summary>
    ''' Starts at the largest value so the first gauge tick always sees a timestamp below it, which
    ''' resets the sample search and the filters.
    ''' </summary>
    Private _previousGaugeUpdateTimeStamp As UInt32 = UInt32.MaxValue
#End Region

#Region "Gauges"

    ''' <summary>
    ''' One shared instance per gauge type; GaugeManagement adds these same objects to
    ''' MediaPlayer1.Gauges each time a motion file is selected.
    ''' </summary>
    Private _gaugeChrono As GaugeChrono = New GaugeChrono()
    Private _gaugeMap As GaugeMap = New GaugeMap()
    Private _gaugeSpeed As GaugeSpeed = New GaugeSpeed()
    Private _gaugeAccel As GaugeAccel = New GaugeAccel()
    Private _gaugeAccel2d As GaugeAccel2d = New GaugeAccel2d()
    Private _gaugeAngle As GaugeAngle = New GaugeAngle()

#End Region

#Region "Events"

    'Declaration de l'événement FullScreenStateChanged
    Public Event FullScreenStateChanged(sender As Object, state As Boolean)

    'Declaration de l'événement Showing
    Public Event Showing(sender As Object)

    'Declaration de l'événement Showed
    Public Event Showed(sender As Object)

#End Region

#Region "Private attributes"

    Private _panelTitle As String = Application.ProductName
    Private _selectedMotionFile As Ra1File = Nothing
    Private _selectedMapFile As MapFile = Nothing
    ''' <summary>
    ''' ChronoType values are combined and tested bitwise in SelectedMapFile, so several types can
    ''' be flagged as available at once.
    ''' </summary>
    Private _selectedChronoType As ChronoType = ChronoType.None
    Private _chronoResults As ChronoResults = Nothing
    Private _videoFileSelected As String = String.Empty

#End Region

#Region "Public methods"

#Region "Constructors"

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub

#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Localises the menu and toolbar texts, hands the shared open-video dialog to the video
    ''' button, and wires the runtime handlers. It ends by assigning Nothing to SelectedMotionFile,
    ''' which runs that setter once so every file-dependent control starts disabled.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' File menu items
        ToolStripMenuItemFile.Text = ResourceManager.GetText("menu", "file")
        ToolStripMenuItemFileOpen.Text = ResourceManager.GetText("file_system", "open")
        ToolStripMenuItemFileSave.Text = ResourceManager.GetText("file_system", "save")
        ToolStripMenuItemFileSaveAs.Text = ResourceManager.GetText("file_system", "save_as")
        ToolStripMenuItemFileSaveToFavourites.Text = ResourceManager.GetText("file_system", "save_to_favourites")
        ToolStripMenuItemFileExit.Text = ResourceManager.GetText("menu", "exit")

        ' View menu items
        ToolStripMenuItemView.Text = ResourceManager.GetText("menu", "view")

        ' Video menu items
        ToolStripMenuItemVideo.Text = ResourceManager.GetText("menu", "video")
        ToolStripMenuItemVideoPlay.Text = ResourceManager.GetText("video", "play")
        ToolStripMenuItemVideoStop.Text = ResourceManager.GetText("video", "stop")
        ToolStripMenuItemVideoRecord.Text = ResourceManager.GetText("video", "record")

        ' View menu items
        ToolStripMenuItemView.Text = ResourceManager.GetText("menu", "view")
        ToolStripMenuItemViewFullscreen.Text = ResourceManager.GetText("video", "full_screen")

        ' 3DMS management tool menu item
        ToolStripMenuItemToolsDeviceManagement.Text = ResourceManager.GetText("device_management", "device_management")

        ' Help menu items
        ToolStripMenuItemHelp.Text = ResourceManager.GetText("menu", "help")

        ' Button toolstrip menu items
        ToolStripButtonVideoFile1.Text = ResourceManager.GetText("video", "video_selection")
        ToolStripButtonVideoFile1.ToolTipText = ResourceManager.GetText("video", "video_selection_tip")
        ToolStripButtonVideoFile1.DialogOpenVideoFile = _dialogOpenVideoFile
        ToolStripButtonExplorerMap1.Text = ResourceManager.GetText("map", "map_selection")
        ToolStripButtonExplorerMap1.ToolTipText = ResourceManager.GetText("map", "map_selection_tip")
        ToolStripButtonChronoType1.Text = ResourceManager.GetText("chrono", "chrono_selection")
        ToolStripButtonChronoType1.ToolTipText = ResourceManager.GetText("chrono", "chrono_selection_tip")
        ToolStripButtonGauge1.Text = ResourceManager.GetText("gauge", "gauge_selection")
        ToolStripButtonGauge1.ToolTipText = ResourceManager.GetText("gauge", "gauge_selection_tip")

        ' These handlers are attached here rather than with Handles, so each one must be attached
        ' exactly once; the overlay dialog handler is attached again in ToolOverlayPicture_Click
        ' only because that method creates a new dialog instance.
        AddHandler Me.VisibleChanged, AddressOf PanelVideoPerf_VisibleChanged
        AddHandler MediaPlayer1.GaugeAdded, AddressOf MediaPlayer1_GaugeAdded
        AddHandler MediaPlayer1.GaugeRemoved, AddressOf MediaPlayer1_GaugeRemoved
        AddHandler MediaPlayer1.DoubleClick, AddressOf MediaPlayer1_DoubleClick
        AddHandler MediaPlayer1.MediaPlaying, AddressOf MediaPlayer1_MediaPlaying
        AddHandler MediaPlayer1.MediaPaused, AddressOf MediaPlayer1_MediaPaused
        AddHandler MediaPlayer1.MediaStopped, AddressOf MediaPlayer1_MediaStopped
        AddHandler MediaPlayer1.KeyDown, AddressOf MediaPlayer1_KeyDown
        AddHandler MediaPlayer1.MouseMove, AddressOf MediaPlayer1_MouseMove
        AddHandler MediaPlayer1.VideoTrackMouseMove, AddressOf MediaPlayer1_VideoTrackMouseMove
        AddHandler _videoEncoding.FrameChanged, AddressOf VideoEncoding_FrameChanged
        AddHandler _videoEncoding.ProgressChanged, AddressOf VideoEncoding_ProgressChanged
        AddHandler _videoEncoding.Completed, AddressOf VideoEncoding_Completed
        AddHandler ToolStripButtonExplorerMap1.SelectedMapChanged, AddressOf ToolStripButtonExplorerMap1_SelectedMapChanged
        AddHandler ToolStripButtonChronoType1.SelectedChronoTypeChanged, AddressOf ToolStripButtonChronoType1_SelectedChronoTypeChanged
        AddHandler ToolStripButtonVideoFile1.SelectedVideoChanged, AddressOf ToolStripButtonVideoFile1_SelectedVideoChanged
        AddHandler _dialogOverlayPicture.VisibleChanged, AddressOf DialogOverlayPicture_VisibleChanged

        ' The Save item stays hidden, but its Ctrl+S shortcut is still set in Show, and its
        ' Enabled flag still follows the selected motion file.
        ToolStripMenuItemFileSave.Visible = False
        SelectedMotionFile = Nothing

    End Sub

    Private Sub PanelVideoPerf_VisibleChanged(sender As Object, e As EventArgs)
        ' The title goes to the hosting form only while this panel is visible and has a parent
        ' form; otherwise PanelTitle only stores it and it is applied on the next visibility
        ' change.
        If Me.Visible And Not Me.ParentForm Is Nothing Then
            Me.ParentForm.Text = PanelTitle
        End If
    End Sub

    Private Sub SplitPanelHorizontal1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SplitPanelHorizontal1.MouseDoubleClick
        ' Double-clicking the splitter resizes the left pane to the width the tree reports as its
        ' full width.
        SplitPanelHorizontal1.SplitterDistance = TreeViewExplorerMotionFile1.GetFullWidth()
    End Sub

#End Region

#Region "Properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property PanelTitle() As String
        Get
            Return _panelTitle
        End Get
        Private Set(ByVal value As String)

            ' Returning early when the title has not changed lets TimerMonitor_Tick assign it on
            ' every tick without rewriting the form caption each time.
            If _panelTitle = value Then Return

            _panelTitle = value
            If Me.Visible And Not Me.ParentForm Is Nothing Then
                Me.ParentForm.Text = value
            End If

        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Property SelectedMotionFile As Ra1File
        Get
            Return _selectedMotionFile
        End Get
        Set(ByVal value As Ra1File)
            _selectedMotionFile = value

            ' Defaults used when value is Nothing or loading throws: no map, empty video path and
            ' an offset of 0.
            Dim newSelectedMapFile As MapFile = Nothing
            Dim newVideoFile As String = String.Empty
            Dim newVideoOffset As Double = 0

            If Not value Is Nothing Then

                Try

                    ' The file is marked as not new as soon as it is selected.
                    value.FlagNew = False

                    ' Create Gauges
                    GaugeManagement(value)

                    ' NONE_MAP_ID marks a file saved without a map; the map then stays Nothing,
                    ' chrono calculation is skipped and the chrono type becomes None.
                    If Not value.MapPath.Equals(GlobalDefinition.NONE_MAP_ID) Then

                        ' The stored map path is relative to MAP_PATH (OnSave writes it with
                        ' MakeShortMapFilePath), so it is expanded before testing.
                        Dim path As String = MapFile.MakeFullMapFilePath(GlobalDefinition.MAP_PATH, value.MapPath)
                        If File.Exists(path) Then
                            newSelectedMapFile = New MapFile(path)
                        Else
                            ' If the stored map no longer exists, the map chosen by
                            ' GetCloserMapFile from the average coordinate of the samples is used
                            ' instead.
                            newSelectedMapFile = MapFile.GetCloserMapFile(GlobalDefinition.MAP_PATH, DataAcq.GetAverageCoordinate(value.DataAcqList))
                        End If

                    End If

                    ' Initialize some Gauges
                    For Each gauge As GaugeSpeed In MediaPlayer1.Gauges.OfType(Of GaugeSpeed)
                        ' Runs after GaugeManagement so the speed gauge is already in the
                        ' collection and receives the file's MaxSpeed.
                        gauge.MaxSpeed = value.MaxSpeed
                    Next

                    newVideoFile = value.VideoPath
                    newVideoOffset = Me.SelectedMotionFile.VideoOffset

                Catch ex As Exception
                    ' Any failure is only logged; the steps below still run with whatever defaults
                    ' or values had been reached before the exception.
                    Log.WriteLine("SelectedMotionFile Exception : " + ex.Message)
                End Try

            End If

            ' The property is set before the toolbar button. If the button then raises
            ' SelectedMapChanged, the handler finds the same reference and returns, so the chrono
            ' results are not recomputed twice.
            SelectedMapFile = newSelectedMapFile
            If Not value Is Nothing Then ToolStripButtonExplorerMap1.SelectedFile = newSelectedMapFile Else ToolStripButtonExplorerMap1.ClearSelection()
            ' The same order is used for the video: SelectedVideoFile opens the media first, so a
            ' SelectedVideoChanged raised by the button finds the same string and returns.
            SelectedVideoFile = newVideoFile
            If Not Me.SelectedMotionFile Is Nothing Then ToolStripButtonVideoFile1.SelectedFile = newVideoFile Else ToolStripButtonVideoFile1.ClearSelection()
            ' The offset is in seconds; the gauge timer, the track tooltip and the encoder all
            ' subtract it from the video time to find the matching sample time.
            SynchroVideo1.value = newVideoOffset

            ' Every file-dependent control is enabled exactly when a motion file is selected; the
            ' video menus are handled separately by SelectedVideoFile.
            MediaPlayer1.Enabled = Not value Is Nothing
            ToolStripVideo.Enabled = Not value Is Nothing
            ToolStripMenuItemFileSave.Enabled = Not value Is Nothing
            ToolStripMenuItemFileSaveAs.Enabled = Not value Is Nothing
            ToolStripMenuItemFileSaveToFavourites.Enabled = Not value Is Nothing
            ToolStripButtonExplorerMap1.Enabled = Not value Is Nothing
            ToolStripButtonChronoType1.Enabled = Not value Is Nothing
            ToolStripButtonGauge1.Enabled = Not value Is Nothing

        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Property SelectedMapFile As MapFile
        Get
            Return _selectedMapFile
        End Get
        Set(ByVal value As MapFile)
            _selectedMapFile = value

            For Each gauge As GaugeMap In MediaPlayer1.Gauges.OfType(Of GaugeMap)
                gauge.Map = value
            Next

            Dim availableChronoType As ChronoType = ChronoType.None
            Dim selectedChronoType As ChronoType = ChronoType.None
            ' A chrono type is available only when the file holds the needed data and the map
            ' holds markers for it: magnetic chrono entries with magnetic markers, or samples with
            ' GPS markers.
            If Not Me.SelectedMotionFile Is Nothing And Not value Is Nothing Then

                If Me.SelectedMotionFile.MagneticChronoList.Count > 0 And value.MarkerMagneticCount > 0 Then availableChronoType = availableChronoType Or ChronoType.Magnetic
                If Me.SelectedMotionFile.DataAcqList.Count > 0 And value.MarkerGpsList.Count > 0 Then availableChronoType = availableChronoType Or ChronoType.GPS

                ' The type stored in the file wins if it is available, GPS before magnetic;
                ' otherwise the first available type is taken, GPS before magnetic. Example: file
                ' stores Magnetic and both are available, so Magnetic is kept; file stores None
                ' and both are available, so GPS is chosen.
                If availableChronoType And Me.SelectedMotionFile.ChronoType And ChronoType.GPS Then
                    selectedChronoType = ChronoType.GPS
                ElseIf availableChronoType And Me.SelectedMotionFile.ChronoType And ChronoType.Magnetic Then
                    selectedChronoType = ChronoType.Magnetic
                ElseIf availableChronoType And ChronoType.GPS Then
                    selectedChronoType = ChronoType.GPS
                ElseIf availableChronoType And ChronoType.Magnetic Then
                    selectedChronoType = ChronoType.Magnetic
                End If

            End If

            ' The property is set before the button, so a SelectedChronoTypeChanged raised by the
            ' button carries the current value and its handler returns without recomputing.
            SelectedChronoType = selectedChronoType

            ' MAJ de l'explorer chronotype
            ToolStripButtonChronoType1.BeginEdit()
            ToolStripButtonChronoType1.AvailableChronoTypes = availableChronoType
            ToolStripButtonChronoType1.SelectedChronoType = selectedChronoType
            ToolStripButtonChronoType1.EndEdit()
            ' With a motion file loaded, the chrono button is shown only if a map is selected;
            ' with no motion file it stays visible but disabled.
            ToolStripButtonChronoType1.Visible = Me.SelectedMotionFile Is Nothing Or Not value Is Nothing

        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Property SelectedChronoType As ChronoType
        Get
            Return _selectedChronoType
        End Get
        Set(ByVal value As ChronoType)
            _selectedChronoType = value
            Dim results As ChronoResults = Nothing

            If Not Me.SelectedMotionFile Is Nothing And Not Me.SelectedMapFile Is Nothing Then
                Select Case value
                    Case ChronoType.GPS
                        ' GPS laps are computed from the map's GPS markers and track width, the
                        ' recorded samples and the global GPS precision.
                        results = ChronoGpsCalculation.GetResults(Me.SelectedMapFile.MarkerGpsList, Me.SelectedMotionFile.DataAcqList, Me.SelectedMapFile.TrackWidth, GlobalDefinition.GPS_PRECISION)
                    Case ChronoType.Magnetic
                        ' Magnetic laps are computed from the map's magnetic marker count and
                        ' start index and the file's magnetic chrono entries.
                        results = ChronoMagneticCalculation.GetResults(Me.SelectedMapFile.MarkerMagneticCount, Me.SelectedMapFile.MarkerMagneticStartIndex, Me.SelectedMotionFile.MagneticChronoList)
                End Select
            End If

            Me.ChronoResults = results
        End Set
    End Property

    ''' <summary>
    ''' Never holds Nothing: a Nothing assignment is replaced by an empty ChronoResults, so readers
    ''' such as the track tooltip can always use LapResults.
    ''' </summary>
    Private Property ChronoResults As ChronoResults
        Get
            Return _chronoResults
        End Get
        Set(ByVal value As ChronoResults)
            If value Is Nothing Then value = New ChronoResults()
            _chronoResults = value

            ' Each chrono gauge shares the same results object.
            For Each gauge As GaugeChrono In MediaPlayer1.Gauges.OfType(Of GaugeChrono)
                gauge.ChronoResults = value
            Next
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private Property SelectedVideoFile As String
        Get
            Return _videoFileSelected
        End Get
        Set(ByVal value As String)
            _videoFileSelected = value

            Dim videoOpenError As Boolean = False
            Dim enableVideoMenus As Boolean = False

            Try
                If File.Exists(value) Then
                    If MediaPlayer1.Play(value) Then
                        ' The record dialog receives the new media's duration.
                        _dialogVideoRecordSettings.MediaDuration = MediaPlayer1.MediaDuration
                        ' A large value here makes the next gauge tick see a smaller timestamp, so
                        ' the sample search and the filters restart for the new video.
                        _previousGaugeUpdateTimeStamp = Int32.MaxValue
                        MediaPlayer1.PlayerBar.Show(PLAYER_BAR_SHOW_DURATION)
                        enableVideoMenus = True
                    Else
                        videoOpenError = True
                    End If
                Else
                    MediaPlayer1.Reset()
                End If
            Catch ex As Exception
            End Try

            GaugeUpdateTimer.Enabled = enableVideoMenus
            ToolStripMenuItemVideoPlay.Enabled = enableVideoMenus
            ToolStripMenuItemVideoStop.Enabled = enableVideoMenus
            ToolStripMenuItemVideoRecord.Enabled = enableVideoMenus
            ToolStripMenuItemViewFullscreen.Enabled = enableVideoMenus
            SynchroVideo1.Enabled = enableVideoMenus

            ' The error message is shown only when the file exists but Play returned False, after
            ' the menus have already been disabled.
            If videoOpenError Then MessageBox.Show(Me, ResourceManager.GetText("file_system", "open_file_error_info", value), ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Set
    End Property

    ''' <summary>
    ''' The three toolbar handlers forward user choices to the matching property and ignore values
    ''' equal to the current one, which also absorbs events raised when the setters update the
    ''' buttons themselves.
    ''' </summary>
    Private Sub ToolStripButtonExplorerMap1_SelectedMapChanged(sender As Object, value As MapFile)

        If Me.SelectedMapFile Is value Then Return
        Me.SelectedMapFile = value

    End Sub

    Private Sub ToolStripButtonChronoType1_SelectedChronoTypeChanged(sender As Object, value As ChronoType)

        If Me.SelectedChronoType = value Then Return
        Me.SelectedChronoType = value

    End Sub

    Private Sub ToolStripButtonVideoFile1_SelectedVideoChanged(sender As Object, value As String)

        ' SelectedVideoFile is never Nothing: it starts empty and the setters assign a string, so
        ' Equals is safe on it.
        If Me.SelectedVideoFile.Equals(value) Then Return
        Me.SelectedVideoFile = value

    End Sub

#End Region

#Region "File Menu handler"

    ''' <summary>
    ''' Remembers the chosen folder under "Open3DMS", offers to save the current file's changes
    ''' before replacing it, then loads the new file; if loading fails the selection is cleared and
    ''' the error text is shown.
    ''' </summary>
    Private Sub ToolStripMenuItemOpenFile_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileOpen.Click

        Try

            ' MAJ du dialog d'ouverture
            _dialogOpenMotionFile.Title = ResourceManager.GetText("file_system", "open")
            _dialogOpenMotionFile.InitialDirectory = _privateProfile.GetString("DIR", "Open3DMS", String.Empty)
            ' The filter accepts both .rmz and .ra1 files, although saving always writes .ra1.
            _dialogOpenMotionFile.Filter = ResourceManager.GetText("file_system", "3dms_file_filter", "|*.rmz;*.ra1")
            _dialogOpenMotionFile.FileName = String.Empty

            ' Affichage du dialog d'ouverture
            If _dialogOpenMotionFile.ShowDialog(Me) = DialogResult.OK Then

                _privateProfile.WriteString("DIR", "Open3DMS", Path.GetDirectoryName(_dialogOpenMotionFile.FileName))

                CheckSaveChange()

                Try
                    SelectedMotionFile = New Ra1File(_dialogOpenMotionFile.FileName)
                Catch ex As Exception
                    SelectedMotionFile = Nothing
                    MessageBox.Show(Me, ex.Message, ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub ToolStripMenuItemSaveFile_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileSave.Click

        ' A file already on disk is saved in place; one that has never been saved goes through the
        ' destination prompt.
        If Me.SelectedMotionFile Is Nothing Then Return
        If File.Exists(Me.SelectedMotionFile.Path) Then OnSave(Me.SelectedMotionFile.Path) Else SelectSaveMotionFileDestination()

    End Sub

    Private Sub ToolStripMenuItemSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileSaveAs.Click
        If Me.SelectedMotionFile Is Nothing Then Return
        OnSaveAs(Me.SelectedMotionFile.Name)
    End Sub

    Private Sub ToolStripMenuItemSaveAsMy_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemFileSaveToFavourites.Click
        If Me.SelectedMotionFile Is Nothing Then Return
        OnSaveAsMy(Me.SelectedMotionFile.Name)
    End Sub

#End Region

#Region "Video Menu handler"

    Private Sub ToolStripMenuItemPlayerPlay_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemVideoPlay.Click

        ' Playing and Paused both toggle pause; only Stopped starts playback again from the
        ' player's current file.
        Select Case MediaPlayer1.MediaState
            Case MediaState.Playing
                MediaPlayer1.TogglePause()
            Case MediaState.Paused
                MediaPlayer1.TogglePause()
            Case MediaState.Stopped
                MediaPlayer1.Play()
        End Select

    End Sub

    Private Sub ToolStripMenuItemPlayerStop_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemVideoStop.Click

        MediaPlayer1.Stop()

    End Sub

    ''' <summary>
    ''' Shows the encoding settings for the current video, starts encoding with the synchro offset,
    ''' the recorded samples and the live gauges, then blocks on the progress dialog; closing that
    ''' dialog with Cancel aborts the encoder.
    ''' </summary>
    Private Sub ToolStripMenuItemRecord_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemVideoRecord.Click

        Try

            If MediaPlayer1 Is Nothing Then Return

            ' Affichage du dialog des parametres de l'encodage
            _dialogVideoRecordSettings.InitialDirectory = _privateProfile.GetString("DIR", "SaveVideo", Environment.GetFolderPath(Environment.SpecialFolder.MyVideos))

            If _dialogVideoRecordSettings.ShowDialog(Me, SelectedVideoFile) = DialogResult.OK Then

                _privateProfile.WriteString("DIR", "SaveVideo", _dialogVideoRecordSettings.InitialDirectory)
                ' Marquee style is shown until the first ProgressChanged switches the bar to
                ' blocks with a real value.
                _dialogVideoRecordProgress.ProgressStyle = ProgressBarStyle.Marquee
                _dialogVideoRecordProgress.Info = ResourceManager.GetText("video_encoding", "video_encoding_in_progress_info", Path.GetFileName(_dialogVideoRecordSettings.OutputFilePath))

                ' Demarrage de l'encodage
                _videoEncoding.Start(_dialogVideoRecordSettings.OutputFilePath, _dialogVideoRecordSettings.Zoom, _dialogVideoRecordSettings.StartPos, _dialogVideoRecordSettings.EndPos, _dialogVideoRecordSettings.LogoVideo, TimeSpan.FromSeconds(SynchroVideo1.value), MediaPlayer1.FileName, MediaPlayer1.MediaVideoResolution, Me.SelectedMotionFile.DataAcqList, MediaPlayer1.Gauges)

                ' Affichage du dialog d'avancement
                If _dialogVideoRecordProgress.ShowDialog(Me) = DialogResult.Cancel Then
                    _videoEncoding.Abort()
                End If

            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "View Menu handler"

    Private Sub ToolStripMenuItemFullscreen_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemViewFullscreen.Click
        ToggleFullScreen()
    End Sub

#End Region

#Region "Tools Menu handler"

    Private Sub ToolStripMenuItemHorizon_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItemHorizon.Click
        ' A visible horizon dialog is only left as is; otherwise a new instance is created and
        ' shown, and the gauge timer writes its Angle on every tick.
        If _dialogHorizon.Visible Then Return
        _dialogHorizon = New DialogHorizon
        _dialogHorizon.Show()
        _dialogHorizon.BringToFront()
    End Sub

    Private Sub ToolOverlayPicture_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemRecordFrame.Click
        ' A fresh overlay dialog needs its own VisibleChanged handler so that frame events from
        ' the encoder follow its visibility.
        If _dialogOverlayPicture.Visible Then Return
        _dialogOverlayPicture = New DialogOverlayPicture
        AddHandler _dialogOverlayPicture.VisibleChanged, AddressOf DialogOverlayPicture_VisibleChanged
        _dialogOverlayPicture.Show(Me)
    End Sub

#End Region

#Region "TreeViewExplorer handler"

    ''' <summary>
    ''' Selecting a different existing file in the tree offers to save the current changes, then
    ''' loads it; a missing path or the already-selected file does nothing.
    ''' </summary>
    Private Sub TreeViewExplorerMotionFile1_SelectedFileChanged(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.SelectedFileChanged

        Try

            If Not File.Exists(path) Then Return
            If Not Me.SelectedMotionFile Is Nothing AndAlso SelectedMotionFile.Path.Equals(path) Then Exit Sub

            CheckSaveChange()
            Try
                Me.SelectedMotionFile = New Ra1File(path)
            Catch ex As Exception
                SelectedMotionFile = Nothing
                MessageBox.Show(Me, ex.Message, ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
        End Try

    End Sub

    Private Sub TreeViewExplorerMotionFile1_ElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.ElementRemoved

        If Me.SelectedMotionFile Is Nothing Then Return
        ' When a removed tree element matches the selected file's path by PathContains, the
        ' selection is cleared and every file-dependent control is disabled.
        If SelectedMotionFile.Path.PathContains(path) Then Me.SelectedMotionFile = Nothing

    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemFileModified(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemFileModified

        If Me.SelectedMotionFile Is Nothing Then Return
        If Me.SelectedMotionFile.Path.PathEquals(path) Then

            Try
                Me.SelectedMotionFile.Equals(New Ra1File(path))
            Catch ex As Exception
            End Try

        End If

    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementCreated(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemElementCreated
        If Me.SelectedMotionFile Is Nothing Then Return
        Me.SelectedMotionFile.Path.PathContains(path)
    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementMoved(sender As Object, oldPath As String, newPath As String) Handles TreeViewExplorerMotionFile1.FileSystemElementMoved
        If Me.SelectedMotionFile Is Nothing Then Return
        ' Keeps the selected file following a rename or move by replacing the old path part
        ' case-insensitively. Example: C:\Runs\a.ra1 with C:\Runs moved to D:\Runs becomes
        ' D:\Runs\a.ra1.
        If Me.SelectedMotionFile.Path.PathContains(oldPath) Then Me.SelectedMotionFile.Path = Me.SelectedMotionFile.Path.ReplaceCaseInsensitive(oldPath, newPath)
    End Sub

    Private Sub TreeViewExplorerMotionFile1_FileSystemElementRemoved(sender As Object, path As String) Handles TreeViewExplorerMotionFile1.FileSystemElementRemoved
        If Me.SelectedMotionFile Is Nothing Then Return
        Me.SelectedMotionFile.Path.PathContains(path)
    End Sub

#End Region

#Region "MediaPlayer handlers"

    ''' <summary>
    ''' Restores the gauge's saved scale, position and visibility from the section named after its
    ''' type, with defaults 1.0, (0.5, 0.75) and hidden, then lists it in the gauge button. Layout
    ''' is suspended so the three changes are applied in one pass.
    ''' </summary>
    Private Sub MediaPlayer1_GaugeAdded(sender As Object, ByVal gauge As Gauge)

        gauge.SuspendLayout()
        gauge.Scale = _privateProfile.GetSingle(gauge.GetType().ToString(), "Scale", 1.0F)
        gauge.LocationRatio = New PointF(_privateProfile.GetSingle(gauge.GetType().ToString(), "X", 0.5F), _privateProfile.GetSingle(gauge.GetType().ToString(), "Y", 0.75F))
        gauge.Visible = _privateProfile.GetBoolean(gauge.GetType().ToString(), "Visible", False)
        gauge.ResumeLayout(True)

        ToolStripButtonGauge1.AddGauge(gauge)

    End Sub

    Private Sub MediaPlayer1_GaugeRemoved(sender As Object, ByVal gauge As Gauge)

        ' Stores the same four keys that MediaPlayer1_GaugeAdded reads, so a gauge removed and
        ' added again keeps its layout.
        _privateProfile.WriteBoolean(gauge.GetType().ToString(), "Visible", gauge.Visible)
        _privateProfile.WriteSingle(gauge.GetType().ToString(), "Scale", gauge.Scale)
        _privateProfile.WriteSingle(gauge.GetType().ToString(), "X", gauge.LocationRatio.X)
        _privateProfile.WriteSingle(gauge.GetType().ToString(), "Y", gauge.LocationRatio.Y)

        ToolStripButtonGauge1.RemoveGauge(gauge)

    End Sub

    Private Sub MediaPlayer1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleFullScreen()
    End Sub

    ''' <summary>
    ''' Pause keeps the gauge timer running as well, so gauges follow seeks made while paused; only
    ''' Stop disables it.
    ''' </summary>
    Private Sub MediaPlayer1_MediaPlaying(ByVal sender As Object)

        ToolStripMenuItemVideoPlay.Text = ResourceManager.GetText("video", "pause")
        ToolStripMenuItemVideoPlay.Image = My.Resources.PlayerPause
        GaugeUpdateTimer.Enabled = True

    End Sub

    Private Sub MediaPlayer1_MediaPaused(ByVal sender As Object)

        ToolStripMenuItemVideoPlay.Text = ResourceManager.GetText("video", "play")
        ToolStripMenuItemVideoPlay.Image = My.Resources.PlayerPlay
        GaugeUpdateTimer.Enabled = True

    End Sub

    Private Sub MediaPlayer1_MediaStopped(ByVal sender As Object)

        ToolStripMenuItemVideoPlay.Text = ResourceManager.GetText("video", "play")
        ToolStripMenuItemVideoPlay.Image = My.Resources.PlayerPlay
        ' After stopping, each gauge is reset to its idle state. The Select compares exact types,
        ' so a subclass of a gauge type would fall to Case Else and not be reset.
        GaugeUpdateTimer.Enabled = False

        ' Clear Gauges
        For Each gauge As Gauge In MediaPlayer1.Gauges

            Select Case gauge.[GetType]
                Case GetType(GaugeAngle)
                    DirectCast(gauge, GaugeAngle).Reset()
                Case GetType(GaugeAccel)
                    DirectCast(gauge, GaugeAccel).Reset()
                Case GetType(GaugeSpeed)
                    DirectCast(gauge, GaugeSpeed).Reset()
                Case GetType(GaugeChrono)
                    DirectCast(gauge, GaugeChrono).Reset()
                Case GetType(GaugeMap)
                    DirectCast(gauge, GaugeMap).Reset()
                Case GetType(GaugeAccel2d)
                    DirectCast(gauge, GaugeAccel2d).Reset()
                Case Else
            End Select

        Next

    End Sub

    Private Sub MediaPlayer1_KeyDown(sender As Object, e As KeyEventArgs)
        Select Case e.KeyCode
            ' F toggles full screen either way, while Escape only leaves it.
            Case Keys.F
                ToggleFullScreen()
            Case Keys.Escape
                If _fullScreen Then ToggleFullScreen()
        End Select
    End Sub

    Private Sub MediaPlayer1_MouseMove(sender As Object, e As MouseEventArgs)
        ' In full screen a mouse move shows the default cursor and restarts TimerCursorShow; its
        ' tick only stops the timer.
        If _fullScreen Then
            TimerCursorShow.Start()
            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Builds the tooltip for the hovered track time: the video time, plus the lap number and the
    ''' time into that lap when chrono results exist.
    ''' </summary>
    Private Sub MediaPlayer1_VideoTrackMouseMove(sender As Object, value As TimeSpan)

        Try

            ' Calcul de la position sur la trace en fonction de la synchro
            Dim currentPosition As Int32 = CInt((value - TimeSpan.FromSeconds(SynchroVideo1.value)).TotalMilliseconds)

            currentPosition = Max(0, currentPosition)

            ' Calcul du numéro du tour
            Dim lapNumber As Int32 = -1
            Dim chronoTimeSpan As TimeSpan

            If Not Me.ChronoResults Is Nothing Then

                ' LapResults is read in order and the last lap whose start is at or before the
                ' position wins. Example: laps start at 0, 60000 and 125000 ms and the position is
                ' 130000, so this gives lap 3 with 5000 ms elapsed.
                For indexLap As Integer = 0 To Me.ChronoResults.LapResults.Count - 1
                    If currentPosition >= Me.ChronoResults.LapResults(indexLap).StartTimestamp Then
                        ' Elapsed time is capped at 3599999 ms, just under one hour, so the
                        ' mm:ss.fff format never wraps; the lap number is capped at 99.
                        chronoTimeSpan = TimeSpan.FromMilliseconds(Min(currentPosition - Me.ChronoResults.LapResults(indexLap).StartTimestamp, 3600000 - 1))
                        lapNumber = Min(indexLap + 1, 99)
                    End If
                Next

            End If

            ' Affichage
            Dim textToShow As String = (New DateTime(value.Ticks).ToString("HH:mm:ss"))
            ' lapNumber stays -1 when no lap has started yet, so only the time is shown.
            If lapNumber > 0 Then
                textToShow &= vbCrLf & ResourceManager.GetText("chrono", "column_lap_name") & " " & Min(lapNumber, 99).ToString & "  " & (New DateTime(chronoTimeSpan.Ticks).ToString("mm:ss.fff"))
            End If

            MediaPlayer1.VideoTrackToolTipText = textToShow

        Catch ex As Exception
            Trace.WriteLine("PanelVideoPerf - MediaPlayer1_VideoTrackMouseMove: " & ex.Message)
        End Try

    End Sub
#End Region

#Region "TimerMonitor handler"

    ''' <summary>
    ''' Refreshes the title from the selected file, adding "*" when the file is not on disk, and
    ''' keeps the tree selection on the same file.
    ''' </summary>
    Private Sub TimerMonitor_Tick(sender As Object, e As EventArgs) Handles TimerMonitor.Tick

        If Not SelectedMotionFile Is Nothing AndAlso SelectedMotionFile.Path IsNot String.Empty Then
            PanelTitle = Application.ProductName & " - " & If(File.Exists(SelectedMotionFile.Path), SelectedMotionFile.Name, SelectedMotionFile.Name & "*")
            TreeViewExplorerMotionFile1.SelectedFile = SelectedMotionFile.Path
        Else
            PanelTitle = Application.ProductName
            TreeViewExplorerMotionFile1.SelectedFile = String.Empty
        End If

    End Sub

#End Region

#Region "GaugeUpdateTimer handler"

    ''' <summary>
    ''' The Static locals persist across ticks. The sample index moves forward from where the last
    ''' tick stopped, and one low-pass filter per value smooths what the gauges show.
    ''' </summary>
    Private Sub GaugeUpdateTimer_Tick(sender As Object, e As EventArgs) Handles GaugeUpdateTimer.Tick

        Static lastFoundSampleIndex As Integer = 0
        Static lowPassFilterA As New FilterLowPass()
        Static lowPassFilterAccel As New FilterLowPass()
        Static lowPassFilterAccelY As New FilterLowPass()
        Static lowPassFilterSpeed As New FilterLowPass()
        Static lowPassFilterV As New FilterLowPass()
        Static lowPassFilterH As New FilterLowPass()

        Static filterCoef As Integer = 1 ' after playing or stoping media, the filter is being reinitialized (1=init, 0=idle, 2=incremental)

        ' Maps the media time to recording time. Example: media at 12.5 s with an offset of 2.0 s
        ' gives 10500 ms; negative results are clamped to 0 before conversion.
        Dim timestamp As UInt32 = Max(0, (MediaPlayer1.MediaTime.TotalMilliseconds - TimeSpan.FromSeconds(SynchroVideo1.value).TotalMilliseconds))

        Dim angle As Double = 0
        Dim accel As Double = 0
        Dim accelY As Double = 0
        Dim speed As Double = 0

        Dim coordinate As New Gps.GeoCoordinate(0, 0)

        If SelectedMotionFile Is Nothing Then Return

        ' A timestamp smaller than the previous one means a backward seek or a new video, so the
        ' search restarts from the first sample and the filters are asked to reinitialise.
        If timestamp < _previousGaugeUpdateTimeStamp Then
            lastFoundSampleIndex = 0   ' retour arriere -> on remet la recherche depuis le début
            filterCoef = 1
        End If
        _previousGaugeUpdateTimeStamp = timestamp


        ' With an empty sample list all values stay 0 and the map coordinate stays (0, 0).
        If SelectedMotionFile.DataAcqList.Count > 0 Then

            ' Recuperation du DataAcq le plus pertinent par rapport au timestamp courant
            While SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Timestamp < timestamp
                If lastFoundSampleIndex >= SelectedMotionFile.DataAcqList.Count - 1 Then Exit While
                lastFoundSampleIndex += 1
                ' A reinitialise request from a backward seek is kept for this tick.
                If filterCoef <> 1 Then filterCoef = 2
            End While

            ' Valeurs pour les jauges
            accel = lowPassFilterAccel.Update(SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Accel, filterCoef)
            accelY = lowPassFilterAccelY.Update(SelectedMotionFile.DataAcqList(lastFoundSampleIndex).AccelY, filterCoef)

            speed = lowPassFilterSpeed.Update(SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Speed, filterCoef)

            coordinate.Latitude = lowPassFilterV.Update(SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Coordinate.Latitude, filterCoef)
            coordinate.Longitude = lowPassFilterH.Update(SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Coordinate.Longitude, filterCoef)

            ' When the file's angle is not valid the angle filter is fed 0, so the horizon and the
            ' angle gauge stay level.
            angle = lowPassFilterA.Update(If(SelectedMotionFile.IsAngleValid, SelectedMotionFile.DataAcqList(lastFoundSampleIndex).Angle, 0), filterCoef)

        End If

        ' After the first update every later tick runs the filters in incremental mode until the
        ' next backward seek.
        filterCoef = 2

        ' Horizon
        _dialogHorizon.Angle = angle

        ' MAJ des jauges
        For Each gauge As Gauge In MediaPlayer1.Gauges

            Select Case gauge.[GetType]
                Case GetType(GaugeAngle)
                    DirectCast(gauge, GaugeAngle).SetAngle(angle)
                Case GetType(GaugeAccel)
                    DirectCast(gauge, GaugeAccel).SetAccel(accel)
                Case GetType(GaugeSpeed)
                    DirectCast(gauge, GaugeSpeed).SetSpeed(speed)
                Case GetType(GaugeChrono)
                    ' The chrono gauge gets the raw synchronised timestamp, not a filtered value.
                    DirectCast(gauge, GaugeChrono).SetTimestamp(timestamp)
                Case GetType(GaugeMap)
                    ' The current position is drawn as marker 0 in red.
                    DirectCast(gauge, GaugeMap).SetMarkerLocation(0, coordinate, Color.Red)
                Case GetType(GaugeAccel2d)
                    DirectCast(gauge, GaugeAccel2d).SetAccel(accel, accelY)
                Case Else
            End Select

        Next

    End Sub

#End Region

#Region "VideoEncoding handlers"

    Private Sub VideoEncoding_FrameChanged(sender As Object, Frame As System.Drawing.Bitmap)

        ' Encoded frames are pushed to the overlay dialog only while it is visible;
        ' DialogOverlayPicture_VisibleChanged also enables the frame event only in that case.
        If _dialogOverlayPicture.Visible Then
            _dialogOverlayPicture.OverlayPictureBox.Image = Frame
        End If

    End Sub

    Private Sub VideoEncoding_ProgressChanged(sender As Object, Value As Integer)

        Try

            ' Progress arriving after the dialog has closed is ignored.
            If Not _dialogVideoRecordProgress.Visible Then Return

            _dialogVideoRecordProgress.ProgressValue = Value
            _dialogVideoRecordProgress.ProgressStyle = ProgressBarStyle.Blocks

        Catch ex As Exception
        End Try

    End Sub

    Private Sub VideoEncoding_Completed(sender As Object, ByVal result As EncodageResult, info As String)

        Try

            ' Closes the progress dialog if it is still open, which also ends its modal ShowDialog
            ' in ToolStripMenuItemRecord_Click.
            If _dialogVideoRecordProgress.Visible Then
                _dialogVideoRecordProgress.Hide()
                _dialogVideoRecordProgress.Close()
            End If

            Select Case result
                Case EncodageResult.Succeeded
                ' A failed or aborted encoding deletes its partial output file; a successful one
                ' keeps it.
                Case EncodageResult.Failed
                    File.Delete(_dialogVideoRecordSettings.OutputFilePath)
                Case EncodageResult.Aborted
                    File.Delete(_dialogVideoRecordSettings.OutputFilePath)
            End Select

        Catch ex As Exception
        End Try

        Try

            Select Case result
                Case EncodageResult.Succeeded
                    DialogVideoEncodingSucceeded.ShowDialog(Me, ResourceManager.GetText("panel", "panel_video_perf_name"), _dialogVideoRecordSettings.OutputFilePath)
                Case EncodageResult.Failed
                    ' The encoder's info text, when not empty, is added on a new line in
                    ' parentheses.
                    MessageBox.Show(Me, ResourceManager.GetText("video_encoding", "video_encoding_failed_info", Path.GetFileName(_dialogVideoRecordSettings.OutputFilePath)) & If(Not info.Equals(String.Empty), vbCrLf & "(" & info & ")", String.Empty), ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Dialogs handlers"
    Private Sub DialogOverlayPicture_VisibleChanged(sender As Object, e As EventArgs)
        ' Frame events are produced only while the overlay dialog is shown.
        _videoEncoding.EnableFrameEvent = _dialogOverlayPicture.Visible
    End Sub

#End Region

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Asks where to save a file that is not yet on disk; only the two save results act, and any
    ''' other result leaves the file unsaved.
    ''' </summary>
    Private Sub SelectSaveMotionFileDestination()

        ' Demande de confirmation de sauvegarde
        Select Case DialogSelectMotionFileDestination.ShowDialog(Me, ResourceManager.GetText("file_system", "file_save_question", SelectedMotionFile.Name), ResourceManager.GetText("panel", "panel_video_perf_name"))
            Case DialogSelectMotionFileDestinationResult.SaveAs : OnSaveAs(SelectedMotionFile.Name)
            Case DialogSelectMotionFileDestinationResult.SaveAsMy : OnSaveAsMy(SelectedMotionFile.Name)
        End Select

    End Sub

#Region "Save Files"

    ''' <summary>
    ''' Copies the current map, chrono type, video path and offset from the controls into the motion
    ''' file before writing it, so these are the same four fields FileModified compares.
    ''' </summary>
    Protected Sub OnSave(path As String)

        Try

            If Me.SelectedMotionFile Is Nothing Then Return

            ' The map path is stored relative to MAP_PATH, or as NONE_MAP_ID when no map is
            ' selected, matching how the SelectedMotionFile setter reads it back.
            Me.SelectedMotionFile.MapPath = If(Not Me.SelectedMapFile Is Nothing, MapFile.MakeShortMapFilePath(GlobalDefinition.MAP_PATH, Me.SelectedMapFile.Path), GlobalDefinition.NONE_MAP_ID)
            Me.SelectedMotionFile.ChronoType = ToolStripButtonChronoType1.SelectedChronoType
            Me.SelectedMotionFile.VideoPath = ToolStripButtonVideoFile1.SelectedFile
            Me.SelectedMotionFile.VideoOffset = Me.SynchroVideo1.value

            Dim modified As Boolean = False
            ' Whether the file existed before writing decides whether the internal monitor is told
            ' the file was modified or created.
            If File.Exists(path) Then modified = True

            Me.SelectedMotionFile.SaveAs(path)
            If modified Then
                FileSystemInternalMonitor.Monitor1.ElementModified(path)
            Else
                FileSystemInternalMonitor.Monitor1.ElementCreated(path)
            End If

        Catch ex As Exception
            ' Any failure while saving is reported with the target name only.
            MessageBox.Show(Me, ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(path)), ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Protected Sub OnSaveAs(fileName As String)

        Try

            _dialogSaveMotionFile.Title = ResourceManager.GetText("file_system", "save_as")
            ' Falls back to the folder of the last file opened by the dialog when no save directory
            ' has been stored.
            _dialogSaveMotionFile.InitialDirectory = _privateProfile.GetString("DIR", "Save3DMS", If(_dialogOpenMotionFile.FileName = String.Empty, String.Empty, Path.GetDirectoryName(_dialogOpenMotionFile.FileName)))
            _dialogSaveMotionFile.Filter = ResourceManager.GetText("file_system", "3dms_file_filter", "|*.ra1")
            ' The dialog is preselected with the motion file's name; the filter offers .ra1 only.
            _dialogSaveMotionFile.FileName = fileName

            ' Affichage du dialog de sauvegarde
            If _dialogSaveMotionFile.ShowDialog(Me) = DialogResult.OK Then
                _privateProfile.WriteString("DIR", "Save3DMS", Path.GetDirectoryName(_dialogSaveMotionFile.FileName))
                OnSave(_dialogSaveMotionFile.FileName)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Saves into the favourites folder under a name the user confirms. The loop repeats until the
    ''' chosen name does not exist yet; cancelling the name dialog leaves without saving.
    ''' </summary>
    Protected Sub OnSaveAsMy(fileName As String)

        Try

            Dim filePath, newName As String
            Do

                ' The extension is forced to .ra1, and the path is passed through FileAutoRename;
                ' its base name is the default offered to the user.
                filePath = IO.Path.Combine(GlobalDefinition.REMOTE_DEVICE_FAVOURITES_PATH, IO.Path.ChangeExtension(fileName, ".ra1"))
                filePath = Utils.FileAutoRename(filePath)

                newName = IO.Path.GetFileNameWithoutExtension(filePath)

                If DialogExplorerCreateNew.ShowDialog(Me, ResourceManager.GetText("file_system", "save_to_favourites"), newName) <> DialogResult.OK Then Exit Sub

                ' The user's name is placed in the same folder with a .ra1 extension, so an
                ' extension typed by the user is replaced.
                filePath = IO.Path.Combine(IO.Path.GetDirectoryName(filePath), IO.Path.ChangeExtension(newName, ".ra1"))
                If Not File.Exists(filePath) Then Exit Do

                MessageBox.Show(Me, ResourceManager.GetText("file_system", "save_file_error_info", newName) & vbCrLf & ResourceManager.GetText("file_system", "file_already_exits_info"), ResourceManager.GetText("panel", "panel_video_perf_name"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Loop

            OnSave(filePath)

        Catch ex As Exception
        End Try

    End Sub

#End Region

    Private Sub TimerCursorShow_Tick(sender As Object, e As EventArgs) Handles TimerCursorShow.Tick

        TimerCursorShow.Stop()

    End Sub

    Private Sub ToggleFullScreen()

        ' Full screen is possible only while the full-screen menu is enabled, which
        ' SelectedVideoFile allows only after a video has opened successfully.
        If Not ToolStripMenuItemViewFullscreen.Enabled Then Exit Sub

        ' Hide the parent because Form does not draw correctly during update
        Me.Parent.Visible = False
        Me.SuspendLayout()

        _fullScreen = Not _fullScreen

        If _fullScreen Then

            RaiseEvent FullScreenStateChanged(Me, True)

            ' Displays video on fullscreen
            SplitPanelHorizontal1.Panel2.SuspendLayout()
            ' Entering full screen moves MediaPlayer1 out of the split panel's right pane onto
            ' this panel at full size, and removes the split panel and menu strip; leaving does
            ' the reverse and puts the toolbar panel back.
            SplitPanelHorizontal1.Panel2.Controls.Remove(TableLayoutPanelToolStrip)
            SplitPanelHorizontal1.Panel2.Controls.Remove(MediaPlayer1)
            SplitPanelHorizontal1.Panel2.ResumeLayout(False)
            SplitPanelHorizontal1.Panel2.PerformLayout()

            MediaPlayer1.Size = Me.Size
            Me.Controls.Add(MediaPlayer1)
            Me.Controls.Remove(SplitPanelHorizontal1)
            Me.Controls.Remove(MenuStrip1)

        Else

            RaiseEvent FullScreenStateChanged(Me, False)

            ' Restore Windowed view
            Me.Controls.Add(SplitPanelHorizontal1)
            Me.Controls.Add(MenuStrip1)
            Me.Controls.Remove(MediaPlayer1)

            SplitPanelHorizontal1.Panel2.SuspendLayout()
            SplitPanelHorizontal1.Panel2.Controls.Add(MediaPlayer1)
            SplitPanelHorizontal1.Panel2.Controls.Add(TableLayoutPanelToolStrip)
            SplitPanelHorizontal1.Panel2.ResumeLayout(False)
            SplitPanelHorizontal1.Panel2.PerformLayout()
        End If

        ' Now show the parent
        Me.Parent.Visible = True

        Me.ResumeLayout(False)
        Me.PerformLayout()

        ' Restore focus to control to handle keyboard events
        Me.Focus()
        Me.Parent.BringToFront()
        Me.Parent.Focus()
    End Sub

#Region "Gauges functions"

    ''' <summary>
    ''' Adds the chrono, map, speed and accel gauges, adds the 2D accel gauge only when the DEBUG
    ''' profile flag is set, and includes the angle gauge only for files whose angle is valid,
    ''' removing it otherwise.
    ''' </summary>
    Private Sub GaugeManagement(selectedAcqFile As Ra1File)

        ' Initialize and add Gauges
        MediaPlayer1.Gauges.Add(_gaugeChrono)
        MediaPlayer1.Gauges.Add(_gaugeMap)
        MediaPlayer1.Gauges.Add(_gaugeSpeed)
        MediaPlayer1.Gauges.Add(_gaugeAccel)
        If _privateProfile.GetBoolean("DEBUG", "GaugeAccel2dEnable", False) = True Then MediaPlayer1.Gauges.Add(_gaugeAccel2d)
        If selectedAcqFile.IsAngleValid Then
            MediaPlayer1.Gauges.Add(_gaugeAngle)
        Else
            MediaPlayer1.Gauges.Remove(_gaugeAngle)
        End If

    End Sub

#End Region

#End Region

#Region "Overriden Methods"

    ''' <summary>
    ''' Hides the base Show so the player is repositioned and made visible, and the file and tree
    ''' shortcuts are assigned only while this panel is shown, with Showing and Showed raised around
    ''' it.
    ''' </summary>
    Public Shadows Sub Show()

        RaiseEvent Showing(Me)

        MediaPlayer1.RefreshMediaPlayerPosition()
        MediaPlayer1.Visible = True

        ToolStripMenuItemFileOpen.ShortcutKeys = Keys.Control Or Keys.O
        ToolStripMenuItemFileSave.ShortcutKeys = Keys.Control Or Keys.S
        ToolStripMenuItemFileSaveAs.ShortcutKeys = Keys.Shift Or Keys.Control Or Keys.S
        ToolStripMenuItemFileSaveToFavourites.ShortcutKeys = Keys.Control Or Keys.Alt Or Keys.S

        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMotionFile1.ToolStripMenuItemFolderDelete.ShortcutKeys = Keys.Delete
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileRename.ShortcutKeys = Keys.F2
        TreeViewExplorerMotionFile1.ToolStripMenuItemFileDelete.ShortcutKeys = Keys.Delete

        MyBase.Show()

        RaiseEvent Showed(Me)

    End Sub

    ''' <summary>
    ''' Clears the same shortcuts that Show assigns, so while hidden this panel's menu items have no
    ''' shortcuts.
    ''' </summary>
    Public Shadows Sub Hide()

        ' The gauges follow the player (Show makes it visible again)
        MediaPlayer1.Visible = False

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

    ''' <summary>
    ''' Returns True when a selected file is not on disk, or when any of its map path, chrono type,
    ''' video path or offset differs from the current controls. Returns False with no file selected
    ''' or on any exception.
    ''' </summary>
    Public Function FileModified() As Boolean

        Dim result As Boolean = False

        Try

            If Me.SelectedMotionFile Is Nothing Then Return False
            If Not File.Exists(Me.SelectedMotionFile.Path) Then Return True

            ' Get modifications status
            result = result Or Not Me.SelectedMotionFile.MapPath.Equals(If(Not Me.SelectedMapFile Is Nothing, MapFile.MakeShortMapFilePath(GlobalDefinition.MAP_PATH, Me.SelectedMapFile.Path), GlobalDefinition.NONE_MAP_ID))
            result = result Or Not Me.SelectedMotionFile.ChronoType = ToolStripButtonChronoType1.SelectedChronoType
            result = result Or Not Me.SelectedMotionFile.VideoPath = ToolStripButtonVideoFile1.SelectedFile
            result = result Or Not Me.SelectedMotionFile.VideoOffset = Me.SynchroVideo1.value

            Return result

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Saves in place when the file exists; otherwise asks for a destination. With nothing modified
    ''' it does nothing.
    ''' </summary>
    Public Sub CheckSaveChange()

        If Not FileModified() Then Exit Sub
        If File.Exists(Me.SelectedMotionFile.Path) Then OnSave(Me.SelectedMotionFile.Path) Else SelectSaveMotionFileDestination()

    End Sub

    ''' <summary>
    ''' Stops playback, stores every gauge's layout in the profile, and if there are unsaved changes
    ''' shows the panel again before prompting to save.
    ''' </summary>
    Public Sub Close()

        MediaPlayer1.Stop()

        ' Save gauges properties
        For Each gauge As Gauge In Me.MediaPlayer1.Gauges

            _privateProfile.WriteBoolean(gauge.GetType().ToString(), "Visible", gauge.Visible)
            _privateProfile.WriteSingle(gauge.GetType().ToString(), "Scale", gauge.Scale)
            _privateProfile.WriteSingle(gauge.GetType().ToString(), "X", gauge.LocationRatio.X)
            _privateProfile.WriteSingle(gauge.GetType().ToString(), "Y", gauge.LocationRatio.Y)

        Next

        If FileModified() Then
            Me.Show()
            CheckSaveChange()
        End If

    End Sub

#End Region

End Class
