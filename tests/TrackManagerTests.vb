''' <summary>Track manager jobs J5-J15, through PanelTrackManager, its strips and the file classes.</summary>
Public Class TrackManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temp folder, named from a fresh Guid, which Dispose deletes
    ''' with everything in it.
    ''' </summary>
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "tm" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One host form per test; each panel under test is docked to fill it at this size.
    ''' </summary>
    Private ReadOnly _form As New Form With {.Size = New Size(1000, 650)}

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>Field, property or method of any access level, found on the type or its bases.</summary>
    Private Shared Function Member(obj As Object, name As String, ParamArray args As Object()) As Object
        ' Walks from the runtime type up through every base, because reflection with NonPublic
        ' returns the private members of the type asked only, not those declared on its bases.
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim t As Type = obj.GetType()
        Do While t IsNot Nothing
            ' Methods come first and are matched by name and argument count, so the first overload
            ' with that count is invoked; properties and fields are looked up only when no
            ' argument is given.
            Dim m = t.GetMethods(flags).FirstOrDefault(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
            If m IsNot Nothing Then Return m.Invoke(obj, args)
            If args.Length = 0 AndAlso t.GetProperty(name, flags) IsNot Nothing Then Return t.GetProperty(name, flags).GetValue(obj)
            If args.Length = 0 AndAlso t.GetField(name, flags) IsNot Nothing Then Return t.GetField(name, flags).GetValue(obj)
            t = t.BaseType
        Loop
        ' Reached once Object, the last base, has been searched without a match.
        Throw New MissingMemberException(name)
    End Function

    Private Shared Function Oval(n As Integer) As List(Of GeoCoordinate)
        ' Point i lies at angle 2πi/n on an ellipse round (1.5, 48), 0.004° across in longitude
        ' and 0.0013° in latitude; with n = 20, point 0 is (1.504, 48) and point 10 is (1.496,
        ' 48).
        Dim list = Enumerable.Range(0, n).Select(Function(i) New GeoCoordinate(1.5 + 0.004 * Math.Cos(2 * Math.PI * i / n), 48 + 0.0013 * Math.Sin(2 * Math.PI * i / n))).ToList()
        ' Closes the loop by repeating the first point, so Oval(20) holds 21 coordinates.
        list.Add(list(0))
        Return list
    End Function

    Private Function SavedMap(name As String) As String
        ' Width 12, orientation 90 and three magnetic markers from index 1 are the values J5 and
        ' J7 read back after opening or saving.
        Dim map As New MapFile With {.TrackCoordinateList = Oval(20), .TrackWidth = 12, .TrackOrientation = 90, .MarkerMagneticCount = 3, .MarkerMagneticStartIndex = 1}
        ' The Time marker is listed before the Start one; with indices 0 and 1 they load as "Time
        ' 0" and "Start 1".
        map.MarkerGpsList = New List(Of GpsMarker) From {New GpsMarker(GpsMarkerType.TypeTime, 0, Oval(20)(10)), New GpsMarker(GpsMarkerType.TypeStart, 1, Oval(20)(0))}
        map.SaveAs(Path.Combine(_dir, name))
        Return map.Path
    End Function

    Private Function OpenPanel(Optional mapPath As String = Nothing) As PanelTrackManager
        Dim panel As New PanelTrackManager With {.Dock = DockStyle.Fill}
        _form.Controls.Add(panel)
        _form.Show()
        Application.DoEvents()
        ' Calls the explorer tree's selection handler with no sender, as a click on the map file
        ' would, which loads it into the panel.
        If mapPath IsNot Nothing Then Member(panel, "TreeViewExplorerMapFile1_SelectedFileChanged", Nothing, mapPath)
        Return panel
    End Function

    Private Shared Function Box(panel As PanelTrackManager) As BoxMapTrackManager
        Return CType(Member(panel, "BoxMapTrackManager1"), BoxMapTrackManager)
    End Function

    <Fact>
    Public Sub J5_SelectingAMapDrawsItAsSavedAndUnmodified()
        Dim panel = OpenPanel(SavedMap("Oval.map"))
        Dim box = TrackManagerTests.Box(panel)
        ' Twenty points plus the repeated first one.
        Assert.Equal(21, box.TrackCoordinateList.Count)
        Assert.Equal(12.0, box.TrackWidth)
        Assert.Equal(90.0, box.Orientation)
        Assert.Equal({"Time 0", "Start 1"}, box.MarkerGpsList.Select(Function(m) m.Name))
        Dim magnetic = CType(Member(panel, "_toolStripMarkerMagnetic1"), ToolStripMarkerMagnetic)
        Assert.Equal({3, 1}, {magnetic.MarkerMagneticCount, magnetic.MarkerMagneticStartIndex})
        ' Loading alone must not mark the file as modified.
        Assert.False(panel.FileModified())
    End Sub

    <Fact>
    Public Sub J7_SaveWritesTheEditsAndLaterDragsStillCountAsChanges()
        Dim mapPath = SavedMap("Oval.map")
        Dim panel = OpenPanel(mapPath)
        ' Edits made through the strips, not on the box directly, must both reach the file and set
        ' the modified flag.
        CType(Member(panel, "_toolStripMap1"), ToolStripMap).TrackWidth = 18
        CType(Member(panel, "_toolStripMarkerMagnetic1"), ToolStripMarkerMagnetic).MarkerMagneticCount = 5
        Assert.True(panel.FileModified())
        ' Invokes the panel's save step with the same path, after which the flag must be clear.
        Member(panel, "OnSave", mapPath)
        Assert.False(panel.FileModified())
        Dim saved As New MapFile(mapPath)
        Assert.Equal(18.0, saved.TrackWidth)
        Assert.Equal(5, saved.MarkerMagneticCount)
        Assert.Equal({"Time 0", "Start 1"}, saved.MarkerGpsList.Select(Function(m) m.Name))
        ' Moving a marker after the save goes through the box's marker controls and must set the
        ' flag again, though the strips are untouched.
        Box(panel).Controls.OfType(Of BoxMarker)().First().Coordinate = Oval(20)(5)
        Assert.True(panel.FileModified())
    End Sub

    <Fact>
    Public Sub J8_KmlGivesItsFirstTraceAndItsPoints_ThenAnImportWithoutTraceKeepsNothingOfIt()
        Dim kmlPath = Path.Combine(_dir, "c.kml")
        ' Longitude,latitude,altitude triples, one per line as KML coordinates are written,
        ' formatted with the invariant culture so the decimal point is a dot on any machine.
        Dim trace = String.Join(vbLf, Oval(20).Take(12).Select(Function(c) FormattableString.Invariant($"{c.Longitude},{c.Latitude},0")))
        Dim placemark = "<Placemark>" & vbLf & "<name>{0}</name>" & vbLf & "<LineString>" & vbLf & "<coordinates>" & vbLf & trace & vbLf & "</coordinates>" & vbLf & "</LineString>" & vbLf & "</Placemark>" & vbLf
        ' Two traces named A and B with the same 12 points, then a point placemark named as a
        ' start marker.
        File.WriteAllText(kmlPath, "<kml>" & vbLf & String.Format(placemark, "A") & String.Format(placemark, "B") &
                          "<Placemark>" & vbLf & "<name>Start 0</name>" & vbLf & "<Point>" & vbLf & "<coordinates>1.504,48.0,0</coordinates>" & vbLf & "</Point>" & vbLf & "</Placemark>" & vbLf & "</kml>")
        Dim kml As New KmlFile(kmlPath)
        Assert.Equal({"A", "B"}, kml.TraceList.Select(Function(t) t.Name))
        Dim panel = OpenPanel()
        ' Only the first trace becomes the track; the point placemark becomes the map's single
        ' marker, of type Start.
        panel.SelectedMapFile = New MapFile With {.TrackCoordinateList = kml.TraceList(0).CoordinateList, .MarkerGpsList = kml.MarkerList}
        Assert.Equal(12, Box(panel).TrackCoordinateList.Count)
        Assert.Equal(GpsMarkerType.TypeStart, Box(panel).MarkerGpsList.Single().Type)

        ' A map with no track or markers must replace all of the previous one and save as empty.
        panel.SelectedMapFile = New MapFile With {.Name = "empty"}
        Assert.Empty(Box(panel).TrackCoordinateList)
        Member(panel, "OnSave", Path.Combine(_dir, "empty.map"))
        Dim saved As New MapFile(Path.Combine(_dir, "empty.map"))
        Assert.Empty(saved.TrackCoordinateList)
        Assert.Empty(saved.MarkerGpsList)
    End Sub

    <Fact>
    Public Sub J9_Ra1Version1GivesItsTrackAndVersion2IsRefused()
        Dim v1 = Path.Combine(_dir, "v1.ra1"), v2 = Path.Combine(_dir, "v2.ra1")
        Using w As New BinaryWriter(File.Create(v1))
            ' Version 1 layout as read here: magic, version string, sample count, then per sample
            ' a UInteger time and six Singles, longitude first at 1.500, 1.501 and 1.502.
            w.Write("RA1") : w.Write("1.0.0.0") : w.Write(3)
            For i As Integer = 0 To 2
                w.Write(CUInt(i * 100)) : w.Write(1.5F + i * 0.001F) : w.Write(48.0F) : w.Write(50.0F) : w.Write(0.0F) : w.Write(0.0F) : w.Write(0.0F)
            Next
            ' Fields after the samples, left zero, empty or False; VideoTests fills the same slots
            ' with a map name, a byte, a video path and an offset.
            w.Write(0) : w.Write("*") : w.Write(CByte(0)) : w.Write("") : w.Write(0.0) : w.Write(False)
        End Using
        Using w As New BinaryWriter(File.Create(v2))
            w.Write("RA1") : w.Write("2.0.0.0") : w.Write(False) : w.Write("*") : w.Write("") : w.Write(0.0F) : w.Write(New Byte(20) {})
        End Using
        Dim track = DataAcq.GetCoordinateList(New Ra1File_v2(v1).DataAcqList)
        Assert.Equal(3, track.Count)
        ' Compared to three decimals, since the value went through a Single and 1.5F + 2 * 0.001F
        ' is not exactly 1.502.
        Assert.Equal(1.502, track(2).Longitude, 3)
        Dim refused = Assert.ThrowsAny(Of Exception)(Function() New Ra1File_v2(v2))
        ' The message must carry the localized text, so the check follows the current resource
        ' language.
        Assert.Contains(ResourceManager.GetText("file_system", "incorrect_file_version_info"), refused.Message)
    End Sub

    <Fact>
    Public Sub J10_NmeaReadsGgaAndRmcPositions()
        Dim nmeaPath = Path.Combine(_dir, "r.nmea")
        File.WriteAllLines(nmeaPath, {"$GPGGA,120000.00,4807.0380,N,01131.0000,E,1,08,0.9,545.4,M,46.9,M,,*47",
                                      "$GPGSV,3,1,11,03,03,111,00,04,15,270,00,06,01,010,00*74",
                                      "$GPRMC,120001.00,A,4807.0500,N,01131.0600,E,22.4,84.4,230394,003.1,W*6A"})
        ' The GSV sentence carries no position, so only the GGA and RMC sentences give points.
        Dim list = New NmeaFile(nmeaPath).CoordinateList
        Assert.Equal(2, list.Count)
        ' NMEA writes ddmm.mmmm: 4807.0380 is 48° 7.038', so 48 + 7.038/60 = 48.1173; likewise
        ' 01131.0600 in the RMC sentence gives 11 + 31.06/60 = 11.5177.
        Assert.Equal(48.1173, list(0).Latitude, 4)
        Assert.Equal(11.5177, list(1).Longitude, 4)
    End Sub

    <Fact>
    Public Sub J11_WidthAndOrientationReachTheMap_AndAWidthNotListedKeepsTheCurrentOne()
        Dim panel = OpenPanel(SavedMap("Oval.map"))
        Dim strip = CType(Member(panel, "_toolStripMap1"), ToolStripMap)
        strip.TrackWidth = 16
        strip.TrackOrientation = 180
        Assert.Equal(16.0, Box(panel).TrackWidth)
        Assert.Equal(180.0, Box(panel).Orientation)
        ' Zero is none of the strip's widths, so the strip keeps 16, as its getter shows.
        strip.TrackWidth = 0
        Assert.Equal(16.0, strip.TrackWidth)
    End Sub

    <Fact>
    Public Sub J12_MarkerButtonsAddStartThenIntermediates_AndDeletingStartDropsThem()
        Dim map As New MapFile With {.TrackCoordinateList = Oval(20)}
        Dim panel = OpenPanel()
        panel.SelectedMapFile = map
        Dim strip = CType(Member(panel, "_toolStripMarkerGPS1"), ToolStripMarkerGPS)
        Dim addTime = CType(Member(strip, "ToolStripButtonMarkerTimeAdd"), ToolStripButton)
        ' Time markers need a start marker first, so the button starts disabled.
        Assert.False(addTime.Enabled)
        Member(strip, "ToolStripButtonMarkerStartAdd_Click", Nothing, EventArgs.Empty)
        Member(strip, "ToolStripButtonMarkerTimeAdd_Click", Nothing, EventArgs.Empty)
        Member(strip, "ToolStripButtonMarkerTimeAdd_Click", Nothing, EventArgs.Empty)
        Dim box = TrackManagerTests.Box(panel)
        ' Each added Time marker is listed before Start, and names are numbered by position.
        Assert.Equal({"Time 0", "Time 1", "Start 2"}, box.MarkerGpsList.Select(Function(m) m.Name))
        ' Removing a Time marker renumbers the rest: Start goes from 2 to 1.
        Member(box, "RemoveMarker", box.Controls.OfType(Of BoxMarker)().First(Function(m) m.Name = "Time 0"))
        Assert.Equal({"Time 0", "Start 1"}, box.MarkerGpsList.Select(Function(m) m.Name))
        ' Taking the Start control off the box removes the Time markers with it and disables Time
        ' adding again.
        box.Controls.Remove(box.Controls.OfType(Of BoxMarker)().First(Function(m) m.Type = GpsMarkerType.TypeStart))
        Assert.Empty(box.MarkerGpsList)
        Assert.False(addTime.Enabled)
    End Sub

    <Fact>
    Public Sub J13_MagneticStartFollowsTheStripCount()
        Dim strip As New ToolStripMarkerMagnetic With {.MarkerMagneticCount = 5}
        ' Index 4 is valid for five markers.
        strip.MarkerMagneticStartIndex = 4
        ' Shrinking to two clamps the start index to the last one, 1; with no markers it becomes
        ' -1.
        strip.MarkerMagneticCount = 2
        Assert.Equal(1, strip.MarkerMagneticStartIndex)
        strip.MarkerMagneticCount = 0
        Assert.Equal(-1, strip.MarkerMagneticStartIndex)
    End Sub

    <Fact>
    Public Sub J14_TrackStripSlicesJoinsAndFiltersWithoutMovingTheStart()
        Dim strip As New ToolStripTrack With {.TrackCoordinateList = Oval(20)}
        Dim join = CType(Member(strip, "CheckBoxJoinStartEnd"), CheckBox)
        ' Joining start and end is on by default, so the closing point is kept until the box is
        ' unchecked.
        Assert.True(join.Checked)
        join.Checked = False
        ' Unjoined, the repeated 21st point is dropped.
        Assert.Equal(Oval(20).Take(20), strip.TrackCoordinateList)
        CType(Member(strip, "NumericUpDownCoordinateStart"), NumericUpDown).Value = 3
        CType(Member(strip, "NumericUpDownCoordinateCount"), NumericUpDown).Value = 10
        ' Start 3 and count 10 select points 3 to 12.
        Assert.Equal(Oval(20).Skip(3).Take(10), strip.TrackCoordinateList)
        strip.FilterLevel = TrackFilterLevel.TrackFilterHigh
        ' The high filter level must give exactly RoundCorner on that same slice with 3 and 178.
        Assert.Equal(FilterPolygon.RoundCorner(Oval(20).Skip(3).Take(10).ToList(), 3, 178), strip.TrackCoordinateList)
        ' An empty list must give an empty output, whatever slice and filter are set.
        strip.TrackCoordinateList = New List(Of GeoCoordinate)
        Assert.Empty(strip.TrackCoordinateList)
    End Sub

    <Fact>
    Public Sub J15_ArrowKeysPanAndTheWheelZooms()
        ' The oval scaled ten times round its centre, so there is room to pan and zoom at scale 4.
        Dim map As New MapFile With {.TrackCoordinateList = Oval(20).Select(Function(c) New GeoCoordinate(1.5 + (c.Longitude - 1.5) * 10, 48 + (c.Latitude - 48) * 10)).ToList()}
        Dim panel = OpenPanel()
        panel.SelectedMapFile = map
        Dim box = TrackManagerTests.Box(panel)
        box.GeoScale = 4
        Dim before = box.DisplayBounds
        ' Left arrow pans the view west, so the displayed western bound decreases.
        Member(box, "ProcessCmdKey", New Message(), Keys.Left)
        Assert.True(box.DisplayBounds.West < before.West)
        Dim scale = box.GeoScale
        ' One wheel notch (delta 120) at the box's centre zooms in, which raises GeoScale.
        Member(box, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, box.Width \ 2, box.Height \ 2, 120))
        Assert.True(box.GeoScale > scale)
    End Sub
End Class
