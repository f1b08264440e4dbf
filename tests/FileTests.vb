''' <summary>
''' Checks the program's file readers and writers, and its GPS, lap-time and filter calculations,
''' against inputs built inside each test. Binary files are written field by field with BinaryWriter
''' through Write into a fresh temp folder, read back by the class under test and compared with the
''' values written. Text formats are written line by line. AssertRefused covers files a reader must
''' reject by matching the exception message against the program's localised text. Timing and
''' geometry tests derive their expected numbers from the same values that built the input.
''' </summary>
Public Class FileTests
    Private ReadOnly _dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "FileTests", Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' Creates or overwrites name in the test folder and lets body write its fields. The writer is
    ''' closed before the path is returned, so a reader sees every byte.
    ''' </summary>
    Private Function Write(name As String, body As Action(Of BinaryWriter)) As String
        Dim p As String = Path.Combine(_dir, name)
        Using w As New BinaryWriter(File.Create(p))
            body(w)
        End Using
        Return p
    End Function

    Private Shared Sub AssertRefused(info As String, open As Func(Of Object))
        Dim text As String = ResourceManager.GetText("file_system", info)
        ' An empty text would be contained in any message, so it is ruled out first.
        Assert.NotEmpty(text)
        ' ThrowsAny accepts any exception type; only its message must carry the localised text.
        Assert.Contains(text, Assert.ThrowsAny(Of Exception)(open).Message)
    End Sub

    ''' <summary>
    ''' Builds an RMZ file with two samples 100 ms apart, one magnetic chrono at 4000 and the map
    ''' name. Version "1.4" adds four more fields.
    ''' </summary>
    Private Function WriteRmz(name As String, version As String) As String
        Return Write(name, Sub(w)
                               ' BinaryWriter writes each String with a length prefix and each
                               ' Integer in four bytes; the tag, the version and the sample count
                               ' come first.
                               w.Write("RMZ") : w.Write(version) : w.Write(2)
                               For i As Integer = 0 To 1
                                   ' Sample i has timestamp 1000 + 100 i, longitude 2 + i,
                                   ' latitude 47 and speed 80 + i, so the highest speed is 81,
                                   ' followed by two more values.
                                   w.Write(CUInt(1000 + 100 * i)) : w.Write(2.0 + i) : w.Write(47.0) : w.Write(80.0 + i) : w.Write(25.0) : w.Write(-30)
                               Next
                               w.Write(1) : w.Write(4000UI) : w.Write("Ledenon")
                               ' Only 1.4 gets the byte read back as ChronoType 2, the video path,
                               ' the offset 1.5 and the value read back as FlagNew.
                               If version = "1.4" Then w.Write(CByte(2)) : w.Write("run.avi") : w.Write(1.5) : w.Write(True)
                           End Sub)
    End Function

    <Fact>
    Public Sub Ra1LoadsAndSavedAgainKeepsItsPoints()
        ' Two samples of seven fields each, one magnetic chrono at 5000, then the map path and the
        ' trailing fields.
        Dim p As String = Write("run.ra1", Sub(w)
                                               w.Write("RA1") : w.Write("1.0.0.0") : w.Write(2)
                                               For i As Integer = 0 To 1
                                                   ' Sample i has longitude 1.5 + i and speed 100 + 20
                                                   ' i, so the second sample is at 2.5 and carries the
                                                   ' 120 read back as MaxSpeed.
                                                   w.Write(CUInt(1000 + 100 * i)) : w.Write(1.5F + i) : w.Write(47.5F) : w.Write(CSng(100 + 20 * i)) : w.Write(12.0F) : w.Write(0.25F) : w.Write(-0.5F)
                                               Next
                                               w.Write(1) : w.Write(5000UI)
                                               w.Write("Circuits/Ledenon") : w.Write(CByte(1)) : w.Write("") : w.Write(0.0) : w.Write(True)
                                           End Sub)
        Dim ra1 As New Ra1File(p)
        Assert.Equal({1000UI, 1100UI}, ra1.DataAcqList.Select(Function(a) a.Timestamp))
        Assert.Equal(New GeoCoordinate(2.5, 47.5), ra1.DataAcqList(1).Coordinate)
        Assert.Equal(5000UI, ra1.MagneticChronoList.Single().Timestamp)
        Assert.Equal(120.0, ra1.MaxSpeed)
        Assert.Equal("Circuits/Ledenon", ra1.MapPath)
        Assert.True(ra1.FlagNew And ra1.IsAngleValid)
        ra1.FlagNew = False ' as opening it in a panel does: the file is written again
        ' A fresh read shows the cleared flag on disk, and Equals finds everything else unchanged.
        Dim again As New Ra1File(p)
        Assert.False(again.FlagNew)
        Assert.True(ra1.Equals(again))
        ' Neither an .ra1 nor an .rmz
        AssertRefused("invalid_file_format_info", Function() New Ra1File(Write("bad.ra1", Sub(w) w.Write("XYZ"))))
    End Sub

    <Fact>
    Public Sub RmzLoadsThroughRa1FileAndRmzFile()
        ' An RMZ opened by Ra1File fills the same lists as an RA1: the second sample is at
        ' longitude 3, and MaxSpeed is 81.
        Dim ra1 As New Ra1File(WriteRmz("new.rmz", "1.4"))
        Assert.Equal({1000UI, 1100UI}, ra1.DataAcqList.Select(Function(a) a.Timestamp))
        Assert.Equal(New GeoCoordinate(3.0, 47.0), ra1.DataAcqList(1).Coordinate)
        Assert.Equal(0.25, ra1.DataAcqList(0).AccelRawX)
        Assert.Equal(4000UI, ra1.MagneticChronoList.Single().Timestamp)
        Assert.Equal(81.0, ra1.MaxSpeed)
        Assert.Equal({"Ledenon", "run.avi"}, {ra1.MapPath, ra1.VideoPath})
        Assert.Equal({2.0, 1.5}, {ra1.ChronoType, ra1.VideoOffset})
        Assert.True(ra1.FlagNew)
        ' An older version ends after the map path; saved again it has the current layout and its flag.
        Dim rmz As New RmzFile(WriteRmz("old.rmz", "1.2"))
        Assert.Equal("Ledenon", rmz.MapFilePath)
        Assert.True(rmz.SaveAs(Path.Combine(_dir, "copy.rmz")))
        rmz.SetFlagNewValue(True)
        Assert.True(RmzFile.GetFlagNewValue(rmz.Path))
        ' A fresh read of the file must equal the object in memory after the flag change.
        Assert.True(rmz.Equals(New RmzFile(rmz.Path)))
        ' A timestamp a little below the one before takes the smallest step after it
        Dim jitter As String = Write("jitter.rmz", Sub(w)
                                                      w.Write("RMZ") : w.Write("1.2") : w.Write(3)
                                                      For Each t As UInteger In {1000UI, 1100UI, 1095UI}
                                                          w.Write(t) : w.Write(2.0) : w.Write(47.0) : w.Write(80.0) : w.Write(25.0) : w.Write(-30)
                                                      Next
                                                      w.Write(0) : w.Write("Ledenon")
                                                  End Sub)
        ' 1095 falls below the 1100 before it; the test expects 1190 in its place, 90 after 1100,
        ' so the list keeps increasing.
        Assert.Equal({1000UI, 1100UI, 1190UI}, New Ra1File(jitter).DataAcqList.Select(Function(a) a.Timestamp))
    End Sub

    <Fact>
    Public Sub MapSavedAndLoadedAgainKeepsEverything()
        Dim map As New MapFile
        map.TrackCoordinateList = New List(Of GeoCoordinate) From {New GeoCoordinate(4.1, 43.9), New GeoCoordinate(4.2, 44.0)}
        map.TrackWidth = 12 : map.TrackOrientation = 270
        ' Markers are added time first and start second; after loading, the start marker comes
        ' first, as the assertion below reads them.
        map.MarkerGpsList = New List(Of GpsMarker) From {New GpsMarker(GpsMarkerType.TypeTime, 1, New GeoCoordinate(4.2, 44.0)), New GpsMarker(GpsMarkerType.TypeStart, 0, New GeoCoordinate(4.1, 43.9))}
        map.MarkerMagneticCount = 3 : map.MarkerMagneticStartIndex = 2
        ' SaveAs is given the name without extension, and the file is read back from track.map.
        map.SaveAs(Path.Combine(_dir, "track"))
        Dim back As New MapFile(Path.Combine(_dir, "track.map"))
        Assert.True(MapFile.Equals(map, back))
        Assert.Equal({"TypeStart 0", "TypeTime 1"}, back.MarkerGpsList.Select(Function(m) m.Type.ToString() & " " & m.Number))
        ' The bounds are the extremes of the two track points: latitudes 44.0 and 43.9, longitudes
        ' 4.1 and 4.2.
        Assert.True(New GeoBounds(44.0, 43.9, 4.1, 4.2) = back.TrackCoordinateBounds)
        ' A map holding only its tag and version "2.0" must be refused for its version.
        AssertRefused("incorrect_file_version_info", Function() New MapFile(Write("new.map", Sub(w)
                                                                                                          w.Write("MAP") : w.Write("2.0")
                                                                                                      End Sub)))
    End Sub

    <Fact>
    Public Sub KmlGivesItsTraceAndMarkers()
        Dim p As String = Path.Combine(_dir, "track.kml")
        ' There are three placemarks: a polygon, a point and a line. Only the line may become a
        ' trace and only the point a marker, and the line's coordinates run over two text lines.
        File.WriteAllLines(p, {"<kml><Document>", "<Placemark>", "<name>Zone</name>", "<Polygon><outerBoundaryIs><LinearRing>", "<coordinates>", "4.5,43.25,0 4.6,43.3,0 4.5,43.25,0", "</coordinates>", "</LinearRing></outerBoundaryIs></Polygon>", "</Placemark>",
                               "<Placemark>", "<name>Virage</name>", "<Point>", " <coordinates>4.5,43.25,0</coordinates>", "</Point>", "</Placemark>",
                               "<Placemark>", "<name>Trace</name>", "<LineString>", "<coordinates>", "4.5,43.25,0 4.75,43.5,0", "4.25,43.75,0", "</coordinates>", "</LineString>", "</Placemark>", "</Document></kml>"})
        Dim kml As New KmlFile(p)
        ' KML lists longitude, latitude and altitude; the altitude is dropped, and the points join
        ' across the line break.
        Assert.Equal({New GeoCoordinate(4.5, 43.25), New GeoCoordinate(4.75, 43.5), New GeoCoordinate(4.25, 43.75)}, kml.TraceList.Single().CoordinateList)
        Dim marker As GpsMarker = kml.MarkerList.Single()
        Assert.Equal({"Virage", "TypeUnknowned"}, {marker.Name, marker.Type.ToString()})
        Assert.Equal(New GeoCoordinate(4.5, 43.25), marker.Coordinate)
    End Sub

    <Fact>
    Public Sub NmeaGivesItsCoordinates()
        Dim p As String = Path.Combine(_dir, "run.nmea")
        ' Two GGA sentences, two RMC sentences and one GSV sentence with no position give four
        ' coordinates.
        File.WriteAllLines(p, {"$GPGGA,123519,4807.038,N,01131.000,E,1,08,0.9,545.4,M,46.9,M,,*47", "$GPGSV,3,1,11,03,03,111,00*74",
                               "$GPRMC,123520,A,4807.500,N,01131.500,E,022.4,084.4,230394,003.1,W*6A",
                               "$GPGGA,123521,3351.000,S,07040.000,W,1,08,0.9,545.4,M,46.9,M,,*47", "$GPRMC,123522,A,3351.600,S,07039.000,W,022.4,084.4,230394,003.1,W*6A"})
        Dim c As List(Of GeoCoordinate) = New NmeaFile(p).CoordinateList
        Assert.Equal(4, c.Count)
        ' Positions are degrees then minutes: 4807.038 N is 48 + 7.038/60 = 48.1173, and 01131.000
        ' E is 11 + 31/60 = 11.5167.
        Assert.Equal({48.1173, 11.5167, 48.125, 11.525}, {c(0).Latitude, c(0).Longitude, c(1).Latitude, c(1).Longitude}.Select(Function(v) Math.Round(v, 4)))
        ' South and west are negative
        Assert.Equal({-33.85, -70.6667, -33.86, -70.65}, {c(2).Latitude, c(2).Longitude, c(3).Latitude, c(3).Longitude}.Select(Function(v) Math.Round(v, 4)))
    End Sub

    <Fact>
    Public Sub GpsLapTimesOfARunCirclingTheStartMarker()
        ' 50 m circle at 36 km/h, a sample each 100 ms starting a quarter lap before the marker.
        Dim radius As Double = 50, lap As Double = 2 * Math.PI * radius / 10 * 1000
        ' toLat turns metres into degrees of latitude at 111195 m a degree; at latitude 45, a
        ' degree of longitude is shorter by cos 45°, so toLon is larger.
        Dim center As New GeoCoordinate(5, 45), toLat As Double = 1 / 111195.0, toLon As Double = toLat / Math.Cos(Math.PI / 4)
        Dim run As New List(Of DataAcq)
        For t As Integer = 0 To 110000 Step 100
            ' The angle starts at -π/2, the south of the circle, and grows by 2π every lap.
            Dim a As Double = 2 * Math.PI * t / lap - Math.PI / 2
            run.Add(New DataAcq(CUInt(t), New GeoCoordinate(center.Longitude + radius * Math.Cos(a) * toLon, center.Latitude + radius * Math.Sin(a) * toLat), 36, 0))
        Next
        ' The marker sits east of the centre, a quarter lap on, reached at about 7854 ms and then
        ' once every lap.
        Dim markers As New List(Of GpsMarker) From {New GpsMarker(GpsMarkerType.TypeStart, 0, New GeoCoordinate(center.Longitude + radius * toLon, center.Latitude))}
        Dim laps As List(Of ChronoLapResults) = ChronoGpsCalculation.GetResults(markers, run, 10, 3.0).LapResults
        ' Crossings near 7854, 39270, 70686 and 102102 ms give five laps: the lead-in, three full
        ' laps and the remainder up to 110000 ms.
        Assert.Equal(5, laps.Count)
        Assert.InRange(laps(0).EndTimestamp, lap / 4 - 60, lap / 4 + 60)
        ' Laps 1 to 3 are the full ones, each about 31416 ms, within 60 ms.
        For Each l As ChronoLapResults In laps.GetRange(1, 3)
            Assert.InRange(l.Time, lap - 60, lap + 60)
        Next
    End Sub

    <Fact>
    Public Sub LatitudesTenDegreesApartBothWays()
        Dim gps As New Gps
        ' Ten degrees of latitude at 111195 m a degree is about 1111950 m, and the inverse from
        ' latitude 10 must give back about 20.
        Assert.InRange(gps.LatitudeToDistance(10, 20), 1111900.0, 1112000.0)
        Assert.InRange(gps.DistanceToLatitude(10, 1111950.0), 19.9, 20.1)
    End Sub

    <Fact>
    Public Sub MagneticLapTimes()
        Dim chronos As List(Of ChronoMeasurement) = {1000UI, 11000UI, 31000UI, 43000UI}.Select(Function(t) New ChronoMeasurement With {.Timestamp = t}).ToList()
        ' With 2 as the first argument, each lap spans two passes. laps(0) comes before the first
        ' pass, so Skip(1) leaves the laps starting at 1000 and 31000.
        Dim laps As List(Of ChronoLapResults) = ChronoMagneticCalculation.GetResults(2, 0, chronos).LapResults
        Assert.Equal({1000UI, 31000UI}, laps.Select(Function(l) l.StartTimestamp).Skip(1))
        ' The partial times are gaps between passes, 11000 - 1000 = 10000 and 31000 - 11000 =
        ' 20000, and they sum to the lap time.
        Assert.Equal({10000UI, 20000UI}, laps(1).PartialTime)
        Assert.Equal(30000UI, laps(1).Time)
        ' The last lap ends after one partial time: 43000 - 31000 = 12000.
        Assert.Equal(12000UI, laps(2).PartialTime(0))
    End Sub

    <Fact>
    Public Sub YzfExportLoadsAsRa1()
        Dim yzf As String = Write("run.yzf", Sub(w)
                                                 ' The header is raw ASCII bytes ending in a null
                                                 ' character, not a length-prefixed string.
                                                 w.Write(Text.Encoding.ASCII.GetBytes("1.0.0.0" & vbNullChar))
                                                 ' Of the three records written, the converted file
                                                 ' must hold exactly one sample, with the values
                                                 ' asserted below, and one magnetic chrono, the 2500
                                                 ' written last.
                                                 w.Write(CByte(&H20)) : w.Write(CByte(17)) : w.Write(2000UI) : w.Write(5.5F) : w.Write(45.25F) : w.Write(CUShort(90)) : w.Write(CSByte(127)) : w.Write(CSByte(-127)) : w.Write(CSByte(0))
                                                 w.Write(CByte(&H30)) : w.Write(CByte(2)) : w.Write(CShort(7))
                                                 w.Write(CByte(&H21)) : w.Write(CByte(4)) : w.Write(2500UI)
                                             End Sub)
        Dim p As String = Path.Combine(_dir, "yzf.ra1")
        Assert.True(YzfFile.ExportToRa1(yzf, p))
        Dim ra1 As New Ra1File(p)
        Dim acq As DataAcq = ra1.DataAcqList.Single()
        ' Angle and AccelRawX are rounded to three decimals before they are compared.
        Assert.Equal({2000.0, 5.5, 45.25, 90.0, 90.0, -2.0}, {acq.Timestamp, acq.Coordinate.Longitude, acq.Coordinate.Latitude, acq.Speed, Math.Round(acq.Angle, 3), Math.Round(acq.AccelRawX, 3)})
        Assert.Equal(2500UI, ra1.MagneticChronoList.Single().Timestamp)
        Assert.True(ra1.FlagNew)
    End Sub

    <Fact>
    Public Sub RdaExportHeaderReadsBackThroughRa1FileV2()
        ' MAP_PATH is read by reflection from GlobalDefinition in the program's assembly. An empty
        ' map named as in the header is created under its Circuits folder.
        Dim mapDir As String = Path.Combine(CStr(GetType(Ra1File).Assembly.GetType("GlobalDefinition").GetField("MAP_PATH").GetValue(Nothing)), "Circuits")
        Dim name As String = "Rda" & Path.GetFileName(_dir)
        Directory.CreateDirectory(mapDir)
        File.WriteAllBytes(Path.Combine(mapDir, name & ".map"), {})
        ' The header is raw ASCII: the version ends in a null, then more text with the map name,
        ' also null-terminated, then trailing bytes.
        Dim rda As String = Write("run.rda", Sub(w) w.Write(Text.Encoding.ASCII.GetBytes("1.0.0.0" & vbNullChar & "123456" & name & vbNullChar & "video")))
        Dim p As String = Path.Combine(_dir, "rda.ra1")
        Assert.True(RdaFile.ExportToRa1(rda, p))
        ' The map path comes back relative to the map folder and without extension: Circuits\name.
        Assert.Equal(Path.Combine("Circuits", name), Ra1File_v2.GetMapPath(p))
        Assert.True(Ra1File_v2.GetFlagNewValue(p))
        ' The track manager's import takes version 1 only.
        AssertRefused("incorrect_file_version_info", Function() New Ra1File_v2(p))
    End Sub

    <Fact>
    Public Sub RmoRead()
        Dim p As String = Write("run.rmo", Sub(w)
                                               w.Write(CByte(&H84)) : w.Write(100UI) : w.Write(5.5F) : w.Write(45.25F) : w.Write(CUShort(88)) : w.Write(CSByte(-57)) : w.Write(CSByte(30))
                                               w.Write(CByte(&H86)) : w.Write(900UI)
                                               w.Write(CByte(&H84)) : w.Write(200UI)
                                           End Sub)
        Dim rmo As New RmoFile(p)
        ' The third record repeats the first one's leading byte but stops after its timestamp, and
        ' it must add no sample.
        Dim m As DataAcq = rmo.MotionList.Single()
        ' SpeedRaw 88 and AngleX 30 come back as written, while the -57 written comes back as
        ' -0.57.
        Assert.Equal({100.0, 5.5, 45.25, 88.0, -0.57, 30.0}, {m.Timestamp, m.Coordinate.Longitude, m.Coordinate.Latitude, m.SpeedRaw, m.AccelRawX, m.AngleX})
        Assert.Equal(900UI, rmo.ChronoMagneticList.Single().Timestamp)
    End Sub

    <Fact>
    Public Sub KalmanFilterSettlesOnAStillMeasurementAndFollowsAMovingOne()
        Dim filter As New KalmanFilter
        ' Reads the matrix's private _a array by reflection, flattens it in row order and rounds
        ' each value to two decimals.
        Dim values As Func(Of DotNetMatrix.Matrix, Double()) = Function(m) CType(GetType(DotNetMatrix.Matrix).GetField("_a", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m), Double(,)).Cast(Of Double).Select(Function(v) Math.Round(v, 2)).ToArray()
        Dim z As New DotNetMatrix.Matrix(New Double(,) {{10}, {20}, {0}, {0}})
        ' Only positions are measured: the first update, with no spread on them yet, keeps the start
        Assert.Equal({0.0, 0.0, 0.0, 0.0}, values(filter.Update(z)))
        ' After 40 updates in all, the state matches the measured position, with zero velocity.
        For i As Integer = 2 To 40
            filter.Update(z)
        Next
        Assert.Equal({10.0, 20.0, 0.0, 0.0}, values(filter.X))
        ' A point moving 1 and 2 a step (5 and 10 a second) is followed without lag
        filter = New KalmanFilter
        For i As Integer = 1 To 60
            filter.Update(New DotNetMatrix.Matrix(New Double(,) {{i}, {2 * i}, {0}, {0}}))
        Next
        ' After 60 steps the position is (60, 120) and the velocity (5, 10), that is 1 and 2 a
        ' step at five steps a second.
        Assert.Equal({60.0, 120.0, 5.0, 10.0}, values(filter.X))
    End Sub

    <Fact>
    Public Sub PrivateProfileWriteThenRead()
        Dim ini As New PrivateProfile(Path.Combine(_dir, "Config.ini"))
        ini.WriteString("DIR", "OpenMap", "/tmp/maps")
        ini.WriteSingle("GAUGE", "Scale", 1.5F)
        ' The second write to DIR/OpenMap replaces the first.
        ini.WriteString("DIR", "OpenMap", "/tmp/other")
        Assert.Equal("/tmp/other", ini.GetString("DIR", "OpenMap", ""))
        Assert.Equal(1.5F, ini.GetSingle("GAUGE", "Scale", 0))
        ' A key never written gives back the default passed.
        Assert.Equal("none", ini.GetString("DIR", "SaveMap", "none"))
    End Sub
End Class
