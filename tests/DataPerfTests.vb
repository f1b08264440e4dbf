' The tests start forms of one program: they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DataPerfTests
    Private Const BEST_LAP As Integer = &HFFCDFFCC, BEST_PARTIAL As Integer = &HFFFFF9A8

    ' Point of a 50 m circle (shifted east by shift degrees): 0 is the start line, pi the time marker
    Private Shared Function OnCircle(a As Double, Optional shift As Double = 0) As GeoCoordinate
        Dim toLat As Double = 50 / 111195.0
        Return New GeoCoordinate(4.5 + shift + Math.Cos(a) * toLat / Math.Cos(43.9 * Math.PI / 180), 43.9 + Math.Sin(a) * toLat)
    End Function

    ' A map of the circle in the Map folder: a start and a time marker, two magnetic strips
    Private Shared Sub MakeMap(name As String, shift As Double)
        Dim map As New MapFile With {.TrackWidth = 10, .MarkerMagneticCount = 2}
        map.TrackCoordinateList = Enumerable.Range(0, 37).Select(Function(i) OnCircle(i * Math.PI / 18, shift)).ToList()
        map.MarkerGpsList = New List(Of GpsMarker) From {New GpsMarker(GpsMarkerType.TypeStart, 0, OnCircle(0, shift)), New GpsMarker(GpsMarkerType.TypeTime, 1, OnCircle(Math.PI, shift))}
        map.SaveAs(Path.Combine(Directory.CreateDirectory(Path.Combine(StartTests.GlobalPath("MAP_PATH"), Path.GetDirectoryName(name))).FullName, Path.GetFileName(name)))
    End Sub

    ' A run in the recordings folder: 3.2 laps at 36 km/h but the second whole one at 45 km/h, a sample
    ' each 100 ms leaning 30 degrees; its magnetic strips give laps of 30 s (10 + 20) and 27 s (12 + 15).
    Private Shared Function MakeRun(name As String, mapPath As String) As String
        Dim run As New Ra1File, t As UInteger = 0, a As Double = -Math.PI / 2
        While a < 3.2 * 2 * Math.PI
            Dim speed As Single = If(Math.Floor(a / (2 * Math.PI)) = 1, 45, 36)
            run.DataAcqList.Add(New DataAcq(t, OnCircle(a), speed, 0) With {.SpeedRaw = speed, .AngleX = 30})
            a += speed / 3.6 * 0.1 / 50
            t += 100UI
        End While
        run.MagneticChronoList.AddRange({1000UI, 11000UI, 31000UI, 43000UI, 58000UI}.Select(Function(s) New ChronoMeasurement With {.Timestamp = s}))
        run.MapPath = mapPath
        run.SaveAs(Path.Combine(Directory.CreateDirectory(StartTests.GlobalPath("REMOTE_DEVICE_PATH")).FullName, name & ".ra1"))
        Return run.Path
    End Function

    ' Opens a recording in the data panel as a pick in the recordings tree does
    Private Shared Function Open(form As Form1, file As String) As PanelDataPerf
        CType(Member(form, "ToolStripButtonDataPerf"), ToolStripButton).PerformClick()
        Dim panel As PanelDataPerf = Member(form, "PanelDataPerf1")
        GetType(PanelDataPerf).GetMethod("TreeViewExplorerMotionFile1_SelectedFileChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(panel, {Nothing, file})
        Application.DoEvents()
        Return panel
    End Function

    ' Picks an item of a tool bar drop-down as a click on it does
    Private Shared Sub Pick(panel As PanelDataPerf, button As String, index As Integer)
        Dim dropDown As ToolStripDropDown = CType(Member(panel, button), ToolStripDropDownItem).DropDown
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dropDown, {New ToolStripItemClickedEventArgs(dropDown.Items(index))})
        Application.DoEvents()
    End Sub

    Private Shared Function Member(obj As Object, name As String) As Object
        Return StartTests.Member(obj, name)
    End Function

    Private Shared Function Field(obj As Object, name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(obj)
    End Function

    Private Shared Function BackColors(grid As DataGridView, column As Integer) As Integer()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(column).Style.BackColor.ToArgb()).ToArray()
    End Function

    <Fact>
    Public Sub MapIsTheStoredOneElseTheNearestOrNone()
        MakeMap("Circuit", 0)
        MakeMap(Path.Combine("Far", "Other"), 0.05)
        Dim form As Form1 = StartTests.StartForm()
        Dim maps As ToolStripDropDownItem = Member(Member(form, "PanelDataPerf1"), "ToolStripButtonExplorerMap1")
        ' "None", a separator, then the Map folder's sub-folders and maps
        Dim items As String() = maps.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
        Assert.Equal({ResourceManager.GetText("map", "map_none"), ""}, items.Take(2))
        Assert.True(Array.IndexOf(items, "Far") > 1 And Array.IndexOf(items, "Circuit") > Array.IndexOf(items, "Far"))
        ' No map stored: the one within 1 km of the run; a stored one even 4 km away; "*" for none
        For Each stored As String() In {({"", "Circuit"}), ({Path.Combine("Far", "Other"), "Other"}), ({"*", Nothing})}
            Dim map As MapFile = Member(Open(form, MakeRun("map" & stored(1), stored(0))), "SelectedMapFile")
            Assert.Equal(stored(1), map?.Name)
            Assert.Equal(If(stored(1), ResourceManager.GetText("map", "map_none")), maps.Text)
        Next
        form.Close()
    End Sub

    <Fact>
    Public Sub GpsAndMagneticLapsGiveTheBestLapAndTheIdealTime()
        MakeMap("Circuit", 0)
        Dim form As Form1 = StartTests.StartForm()
        Dim panel As PanelDataPerf = Open(form, MakeRun("laps", ""))
        Dim grid As DataGridView = Member(panel, "DataGridViewChrono1")
        ' GPS: the lap at 45 km/h (2 pi 50 m / 12.5 m/s = 25.13 s) is the best one, and both its partials
        Assert.Equal(ChronoType.GPS, Member(panel, "SelectedChronoType"))
        Assert.Equal({0, 0, BEST_LAP, 0, 0}, BackColors(grid, 4))
        Assert.Equal({0, 0, BEST_PARTIAL, 0, 0}, BackColors(grid, 6))
        Assert.InRange(CType(Member(panel, "LabelIdealTime1"), LabelIdealTime).Value, 25030UI, 25230UI)
        Assert.Equal(45.0, CType(Member(panel, "LabelMaxSpeed1"), LabelMaxSpeed).Value)
        ' Magnetic: best lap 27 s, best partials 10 s (lap 2) and 15 s (lap 3)
        Pick(panel, "ToolStripButtonChronoType1", 1)
        Assert.Equal(ChronoType.Magnetic, Member(panel, "SelectedChronoType"))
        Assert.Equal({"", "00:30.00", "00:27.00", ""}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value))
        Assert.Equal({0, 0, BEST_LAP, 0}, BackColors(grid, 4))
        Assert.Equal({0, BEST_PARTIAL, 0, 0}, BackColors(grid, 5))
        Assert.Equal(25000UI, CType(Member(panel, "LabelIdealTime1"), LabelIdealTime).Value)
        form.Close()
    End Sub

    <Fact>
    Public Sub TimesFromTheStartPastAnHourSortAfterShorterOnes()
        ' Laps of 25 min: 25:00.00, 50:00.00, 1:15:00.00 and 1:40:00.00 from the start
        Dim results As New ChronoResults
        For i As Integer = 0 To 3
            results.LapResults.Add(New ChronoLapResults(1, CUInt(i * 1500000)) With {.EndTimestamp = CUInt((i + 1) * 1500000)})
            results.LapResults(i).PartialTime(0) = 1500000UI
        Next
        Dim grid As New DataGridViewChrono With {.Results = results}
        ' Rows compared as Windows' grid does it when sorting, through SortCompare (Mono's compares the texts itself)
        Dim compare As Func(Of Integer, Integer, Integer) = Function(x, y)
                                                                Dim e As New DataGridViewSortCompareEventArgs(grid.Columns(3), grid.Rows(x).Cells(3).Value, grid.Rows(y).Cells(3).Value, x, y)
                                                                GetType(DataGridView).GetMethod("OnSortCompare", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {e})
                                                                Return e.SortResult
                                                            End Function
        Assert.Equal({"50:00.00", "1:15:00.00"}, {grid.Rows(1).Cells(3).Value, grid.Rows(2).Cells(3).Value})
        Assert.Equal({-1, 1, -1, 1}, {compare(1, 2), compare(2, 1), compare(0, 3), compare(3, 0)})
    End Sub

    <Fact>
    Public Sub PickedLapDrawsItsTraceAndThePointerOnItShowsItsValues()
        MakeMap("Circuit", 0)
        Dim form As Form1 = StartTests.StartForm()
        Dim file As String = MakeRun("trace", "")
        Dim panel As PanelDataPerf = Open(form, file)
        Dim grid As DataGridView = Member(panel, "DataGridViewChrono1"), box As BoxMapDataPerf = Member(panel, "BoxMapDataPerf1")
        grid.ClearSelection()
        grid.Rows(3).Selected = True
        grid.Refresh()
        Dim lap As ChronoLapResults = CType(Member(panel, "ChronoResults"), ChronoResults).LapResults(3)
        Dim trace As List(Of DataAcq) = box.TraceMotionMeasurementList
        Assert.Equal(New Ra1File(file).DataAcqList.Select(Function(d) d.Timestamp).Where(Function(t) t >= lap.StartTimestamp And t <= lap.EndTimestamp), trace.Select(Function(d) d.Timestamp))
        ' The pointer on the 11th point of the lap: cursor there, tooltip with time in the lap, speed and angle
        Dim onTrace As Point = Point.Round(New GeoGraphics(box.Size, box.DisplayBounds, box.Orientation).GetPointFromCoordinate(trace(10).Coordinate))
        Dim move As MethodInfo = GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic)
        move.Invoke(box, {New MouseEventArgs(MouseButtons.None, 0, onTrace.X, onTrace.Y, 0)})
        Dim cursor As Control = Member(box, "TrackCursor"), tip As Form = Field(box, "TipsPerformance1")
        Assert.True(cursor.Visible And tip.Visible)
        Assert.Equal(onTrace, CType(cursor, BoxMapCursor).Location)
        Assert.Equal({"00:01.00", "36km/h", "30°"}, {CType(Member(tip, "LabelCurrentTime"), Label).Text, CType(Member(tip, "LabelSpeed"), Label).Text, CType(Field(tip, "LabelAngle"), Label).Text}.Select(Function(s) s.Split(" "c).Last()))
        ' Far from the trace both go
        move.Invoke(box, {New MouseEventArgs(MouseButtons.None, 0, box.Width \ 2, box.Height \ 2, 0)})
        Assert.False(cursor.Visible Or tip.Visible)
        form.Close()
    End Sub

    <Fact>
    Public Sub SavedMapAndChronoTypeComeBackOnTheNextOpen()
        MakeMap("Circuit", 0)
        Dim file As String = MakeRun("saved", "")
        Dim form As Form1 = StartTests.StartForm()
        Dim panel As PanelDataPerf = Open(form, file)
        Pick(panel, "ToolStripButtonChronoType1", 1)
        CType(Member(panel, "ToolStripMenuItemFileSave"), ToolStripMenuItem).PerformClick()
        Dim saved As New Ra1File(file)
        Assert.Equal({"Circuit", CStr(ChronoType.Magnetic)}, {saved.MapPath, CStr(saved.ChronoType)})
        form.Close()
        panel = Open(StartTests.StartForm(), file)
        Assert.Equal(ChronoType.Magnetic, Member(panel, "SelectedChronoType"))
        ' "None" is kept as none, though a map is near
        Pick(panel, "ToolStripButtonExplorerMap1", 0)
        CType(Member(panel, "ToolStripMenuItemFileSave"), ToolStripMenuItem).PerformClick()
        panel.FindForm().Close()
        panel = Open(StartTests.StartForm(), file)
        Assert.Null(Member(panel, "SelectedMapFile"))
        panel.FindForm().Close()
    End Sub
End Class
