''' <summary>
''' Drives the main form's video panel with an 8 s clip, which ffmpeg makes once for the class, and
''' a 10 s recording written for each test. OpenRecording saves a map and a .ra1 file into the
''' application's folders, switches to the video panel and opens the file as the explorer tree
''' would. The tests then reach controls through StartTests.Member, raise protected input handlers
''' with Raise and let playback advance with Pump. Each test closes its form at the end.
''' </summary>
Public Class VideoTests
    ''' <summary>
    ''' Made once for the class, when the shared field is first initialized, and used by every test.
    ''' </summary>
    Private Shared ReadOnly _video As String = MakeVideo()

    ''' <summary>An 8 s test video (320x240, 25 fps, with sound) made by ffmpeg.</summary>
    Private Shared Function MakeVideo() As String
        ' Fixed path in the temp folder, so each run overwrites the same file.
        Dim p As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "VideoTests")).FullName, "run.mp4")
        ' Needs ffmpeg on the path. -y overwrites, the two lavfi sources give a test pattern and a
        ' sine tone, and -shortest stops at the shorter of the two, both 8 s. WaitForExit keeps
        ' the tests from opening a half-written file.
        Process.Start(New ProcessStartInfo("ffmpeg", "-y -loglevel error -f lavfi -i testsrc=duration=8:size=320x240:rate=25 -f lavfi -i sine=duration=8 -shortest """ & p & """") With {.UseShellExecute = False}).WaitForExit()
        Return p
    End Function

    ''' <summary>
    ''' A map with a start marker, and a 10 s recording on it (a sample each 100 ms, speed 50 + 10 km/h
    ''' a second, angle 5° a second) linked to the video with the given offset, opened in the video
    ''' panel of a new main form.
    ''' </summary>
    Private Shared Function OpenRecording(name As String, offset As Double) As Control
        Dim form As Form1 = StartTests.StartForm()
        Dim map As New MapFile With {.TrackWidth = 12}
        map.TrackCoordinateList = New List(Of GeoCoordinate) From {New GeoCoordinate(5.0, 45.0), New GeoCoordinate(5.01, 45.0)}
        map.MarkerGpsList = New List(Of GpsMarker) From {New GpsMarker(GpsMarkerType.TypeStart, 0, New GeoCoordinate(5.0, 45.0))}
        ' Saved under "VideoTests", the map name the recording refers to, in the application's map
        ' folder.
        map.SaveAs(Path.Combine(StartTests.GlobalPath("MAP_PATH"), "VideoTests"))
        Dim p As String = Path.Combine(StartTests.GlobalPath("REMOTE_DEVICE_PATH"), name & ".ra1")
        Using w As New BinaryWriter(File.Create(p))
            ' 100 samples at 100 ms steps span 0 to 9.9 s.
            w.Write("RA1") : w.Write("1.0.0.0") : w.Write(100)
            For i As Integer = 0 To 99
                ' Per sample: time in ms, longitude moving east by 0.0001, latitude 45, speed 50 +
                ' 10 × (i \ 10), so 50 km/h in the first second up to 140 in the last, and angle 5
                ' × (i \ 10).
                w.Write(CUInt(100 * i)) : w.Write(5.0F + 0.0001F * i) : w.Write(45.0F) : w.Write(CSng(50 + 10 * (i \ 10))) : w.Write(CSng(5 * (i \ 10))) : w.Write(0.0F) : w.Write(0.0F)
            Next
            ' After the samples come 0, the map name, byte 2, the video path, the offset in
            ' seconds and False; the favourites test reads the byte back as ChronoType and the
            ' name as MapPath.
            w.Write(0) : w.Write("VideoTests") : w.Write(CByte(2)) : w.Write(_video) : w.Write(offset) : w.Write(False)
        End Using
        ' Shows the video panel before the file is opened in it.
        CType(StartTests.Member(form, "ToolStripButtonVideoPerf"), ToolStripButton).PerformClick()
        Dim panel As Control = StartTests.Member(form, "PanelVideoPerf1")
        ' As a click on the file in the recordings tree
        panel.GetType().GetMethod("TreeViewExplorerMotionFile1_SelectedFileChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(panel, {Nothing, p})
        Return panel
    End Function

    Private Shared Sub Pump(ms As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        ' Keeps the UI thread pumping, so the player can seek, play and update the gauges while
        ' the test waits.
        While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Sub Raise(control As Control, method As String, e As EventArgs)
        ' Looked up on Control, where OnKeyDown, OnMouseUp and the like are declared; Invoke still
        ' dispatches to any override in the concrete control.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    Private Shared Function Item(panel As Control, name As String) As ToolStripMenuItem
        Return StartTests.Member(panel, name)
    End Function

    Private Shared Function GaugeOf(Of T As Gauge)(panel As Control) As T
        ' Single fails the test unless the player holds exactly one gauge of that type.
        Return CType(StartTests.Member(panel, "MediaPlayer1"), MediaPlayer).Gauges.OfType(Of T).Single()
    End Function

    <Fact>
    Public Sub OpeningARecordingSetsUpItsGaugesMapChronoAndVideo()
        Dim panel As Control = OpenRecording("Open", 1.5)
        Dim player As MediaPlayer = StartTests.Member(panel, "MediaPlayer1")
        ' Sorted by type name, so the order the player keeps them in does not matter.
        Assert.Equal({"GaugeAccel", "GaugeAngle", "GaugeChrono", "GaugeMap", "GaugeSpeed"}, player.Gauges.Select(Function(g) g.GetType().Name).OrderBy(Function(n) n))
        Assert.EndsWith("VideoTests.map", GaugeOf(Of GaugeMap)(panel).Map.Path)
        ' The highest recorded speed, 50 + 10 × 9 = 140, sets the gauge's maximum.
        Assert.Equal(140.0, GaugeOf(Of GaugeSpeed)(panel).MaxSpeed)
        Assert.Equal(ChronoType.GPS, CType(StartTests.Member(panel, "ToolStripButtonChronoType1"), ToolStripButtonChronoType).SelectedChronoType)
        Assert.Equal(_video, CType(StartTests.Member(panel, "ToolStripButtonVideoFile1"), ToolStripButtonVideoFile).SelectedFile)
        Assert.Equal(1.5, CType(StartTests.Member(panel, "SynchroVideo1"), SynchroVideo).value)
        ' Opening starts the video playing; 8 s is the length of the ffmpeg clip.
        Assert.Equal({"Playing", "8"}, {player.MediaState.ToString(), Math.Round(player.MediaDuration.TotalSeconds).ToString()})
        panel.FindForm().Close()
    End Sub

    <Fact>
    Public Sub PlayPauseStopSeekVolumeAndMuteFromTheMenuThePlayerBarAndSpace()
        Dim panel As Control = OpenRecording("Play", 0)
        Dim player As MediaPlayer = StartTests.Member(panel, "MediaPlayer1"), bar As MediaPlayerBar = StartTests.Member(player, "PlayerBar")
        ' The recording opens playing, so the first Play click pauses and the item then reads as
        ' play.
        Item(panel, "ToolStripMenuItemVideoPlay").PerformClick()
        Assert.Equal(MediaState.Paused, player.MediaState)
        Assert.Equal(ResourceManager.GetText("video", "play"), Item(panel, "ToolStripMenuItemVideoPlay").Text)
        Item(panel, "ToolStripMenuItemVideoPlay").PerformClick()
        Assert.Equal(MediaState.Playing, player.MediaState)
        ' Space toggles like the Play item.
        Raise(player, "OnKeyDown", New KeyEventArgs(Keys.Space))
        Assert.Equal(MediaState.Paused, player.MediaState)
        Item(panel, "ToolStripMenuItemVideoStop").PerformClick()
        ' Stop both halts playback and rewinds to zero.
        Assert.Equal({MediaState.Stopped, TimeSpan.Zero}, {CObj(player.MediaState), player.MediaTime})
        Item(panel, "ToolStripMenuItemVideoPlay").PerformClick()
        Assert.Equal(MediaState.Playing, player.MediaState)
        ' The bar seeks where its slider is released, sets the volume and mutes
        Dim slider As SliderBar = StartTests.Member(bar, "SliderBarVideo")
        ' The slider value 6000 lands at 6 s, and after 800 ms more of playback the time is
        ' between 6 and 7 s.
        slider.Value = 6000
        ' The seek happens on release, not while the value changes.
        Raise(slider, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Pump(800)
        Assert.InRange(player.MediaTime.TotalSeconds, 6.0, 7.0)
        CType(StartTests.Member(bar, "SliderBarAudio"), SliderBar).Value = 40
        Raise(StartTests.Member(bar, "IconMute"), "OnClick", EventArgs.Empty)
        ' Audio slider 40 gives volume 0.4; one click on the mute icon turns mute on, read here as
        ' 1.
        Assert.Equal({0.4F, 1.0F}, {player.Volume, If(player.Mute, 1.0F, 0.0F)})
        panel.FindForm().Close()
    End Sub

    <Fact>
    Public Sub PlayAfterPauseGoesOnWhereItPaused()
        Dim panel As Control = OpenRecording("Resume", 0)
        Dim player As MediaPlayer = StartTests.Member(panel, "MediaPlayer1")
        ' Seeks while playing, then pumps so the seek takes effect before pausing.
        player.MediaTime = TimeSpan.FromSeconds(5)
        Pump(800)
        Item(panel, "ToolStripMenuItemVideoPlay").PerformClick()
        Assert.Equal(MediaState.Paused, player.MediaState)
        ' Play returns True when it resumes; the time must then lie between the paused 5 s and 7
        ' s, not back at zero.
        Assert.True(player.Play())
        Pump(300)
        Assert.Equal(MediaState.Playing, player.MediaState)
        Assert.InRange(player.MediaTime.TotalSeconds, 5.0, 7.0)
        panel.FindForm().Close()
    End Sub

    <Fact>
    Public Sub GaugesShowTheRecordingAtTheVideoTimeMinusTheOffset()
        Dim panel As Control = OpenRecording("Sync", 2.0)
        Dim player As MediaPlayer = StartTests.Member(panel, "MediaPlayer1")
        Dim speed As Func(Of Single) = Function() GetType(GaugeSpeed).GetField("_speed", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(GaugeOf(Of GaugeSpeed)(panel))
        ' The recording opens playing, so this click pauses it and the gauges stay on a fixed
        ' time.
        Item(panel, "ToolStripMenuItemVideoPlay").PerformClick()
        player.MediaTime = TimeSpan.FromSeconds(5.5)
        Pump(1500)
        ' 5.5 s (and one frame) of video, less 2 s, is 3.54 s of the recording: 80 km/h
        Assert.Equal(80, Math.Round(speed()))
        ' Offset 4 puts the same paused 5.54 s of video at 1.54 s of the recording, in its second
        ' second: 50 + 10 = 60 km/h.
        CType(StartTests.Member(panel, "SynchroVideo1"), SynchroVideo).value = 4.0
        Pump(500)
        Assert.Equal(60, Math.Round(speed()))
        panel.FindForm().Close()
    End Sub

    <Fact>
    Public Sub GaugeLayoutIsWrittenToTheConfigAndReadBack()
        Dim panel As Control = OpenRecording("Layout", 0)
        Dim speed As GaugeSpeed = GaugeOf(Of GaugeSpeed)(panel)
        ' Scale 1.2 plus one zoom-in step reads back as 1.3 after the reopen.
        speed.Scale = 1.2F
        CType(StartTests.Member(speed, "ZoomInToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        speed.LocationRatio = New PointF(0.25F, 0.4F)
        ' Shown from the gauge button's item
        Dim button As ToolStripButtonGauge = StartTests.Member(panel, "ToolStripButtonGauge1")
        ' The item whose Tag is this gauge shows it; closing the form then writes the layout that
        ' the next opening reads.
        button.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Tag Is speed).PerformClick()
        panel.FindForm().Close()

        panel = OpenRecording("Layout", 0)
        speed = GaugeOf(Of GaugeSpeed)(panel)
        Assert.Equal({1.3F, 0.25F, 0.4F}, {speed.Scale, speed.LocationRatio.X, speed.LocationRatio.Y})
        Assert.True(speed.Visible)
        ' The gauge's window hides with the panel, and comes back with it, still shown by choice
        Dim form As Form1 = panel.FindForm()
        CType(StartTests.Member(form, "ToolStripButtonTrackManager"), ToolStripButton).PerformClick()
        ' The gauge's own Visible, the state chosen for it, stays True while its Form window is
        ' hidden.
        Assert.Equal({False, True}, {CType(speed, Form).Visible, speed.Visible})
        CType(StartTests.Member(form, "ToolStripButtonVideoPerf"), ToolStripButton).PerformClick()
        Assert.True(CType(speed, Form).Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub FullScreenFromTheViewMenuFEscapeAndDoubleClick()
        Dim panel As Control = OpenRecording("Full", 0)
        Dim form As Form = panel.FindForm(), player As Control = StartTests.Member(panel, "MediaPlayer1"), status As Control = StartTests.Member(form, "StatusStrip1")
        ' Full screen means the player sits directly in the panel, the status strip is hidden and
        ' the form has no border.
        Dim isFull As Func(Of Boolean) = Function() player.Parent Is panel And Not status.Visible And form.FormBorderStyle = FormBorderStyle.None
        Item(panel, "ToolStripMenuItemViewFullscreen").PerformClick()
        Assert.True(isFull())
        Raise(player, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        Assert.False(isFull())
        ' Leaving full screen puts the player back in the lower pane of the split and shows the
        ' status strip again.
        Assert.True(player.Parent Is StartTests.Member(panel, "SplitPanelHorizontal1").Panel2 And status.Visible)
        Raise(player, "OnKeyDown", New KeyEventArgs(Keys.F))
        Assert.True(isFull())
        ' A double-click toggles full screen off again.
        Raise(player, "OnDoubleClick", EventArgs.Empty)
        Assert.False(isFull())
        panel.FindForm().Close()
    End Sub

    <Fact>
    Public Sub SaveToFavouritesKeepsTheVideoAndOffsetWithTheMapAndChronoType()
        ' Only this form's trees hear of the new file, not those of the closed forms of other tests
        GetType(FileSystemInternalMonitor).GetField("CreatedEvent", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(FileSystemInternalMonitor.Monitor1, Nothing)
        Dim panel As Control = OpenRecording("Fav", 2.0)
        ' Changed from the 2.0 stored in the file, so the favourite must keep 3.5.
        CType(StartTests.Member(panel, "SynchroVideo1"), SynchroVideo).value = 3.5
        ' The name dialog is answered as soon as it shows
        Dim answer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler answer.Tick, Sub()
                                    ' ToList copies the open forms, since clicking OK closes the
                                    ' dialog while the loop runs.
                                    For Each dialog As DialogExplorerCreateNew In Application.OpenForms.OfType(Of DialogExplorerCreateNew).ToList()
                                        StartTests.Member(dialog, "TextBoxFileName").Text = "Kept"
                                        StartTests.Member(dialog, "ButtonOk").PerformClick()
                                    Next
                                End Sub
        Item(panel, "ToolStripMenuItemFileSaveToFavourites").PerformClick()
        ' Disposed once the save returns, so no later dialog is answered.
        answer.Dispose()
        ' Saved under the typed name in the favourites folder.
        Dim kept As New Ra1File(Path.Combine(StartTests.GlobalPath("REMOTE_DEVICE_FAVOURITES_PATH"), "Kept.ra1"))
        Assert.Equal({_video, "VideoTests"}, {kept.VideoPath, kept.MapPath})
        Assert.Equal({3.5, 2.0}, {kept.VideoOffset, CDbl(kept.ChronoType)})
        panel.FindForm().Close()
    End Sub
End Class
