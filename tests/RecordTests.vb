''' <summary>
''' Drives video recording end to end with ffmpeg and ffprobe: test videos are generated, encoded
''' through VideoEncoding, and the output's size, frame count and pixels are probed. Record starts
''' an encoding and pumps the message loop until its Completed event brings a result and a message.
''' The first test sets the encoding up as the video panel does, from a saved recording and the
''' panel's record settings. The second test covers an aborted encoding and a failed one.
''' </summary>
Public Class RecordTests
    Private ReadOnly _dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "RecordTests", Guid.NewGuid().ToString("N"))).FullName

    Private Shared Function Run(ByVal tool As String, ByVal args As String) As String
        ' "-v error" limits the tools' logging to errors; stdout is read to its end and trimmed,
        ' so one-line probe output compares as plain text.
        Using p As Process = Process.Start(New ProcessStartInfo(tool, "-v error " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    Private Function MakeVideo(ByVal name As String, ByVal size As String, ByVal seconds As Integer) As String
        Dim video As String = Path.Combine(_dir, name)
        ' Generates a lavfi test pattern of the given size and length at 25 frames a second, with
        ' a sine audio track; -y overwrites.
        Run("ffmpeg", String.Format("-y -f lavfi -i testsrc=size={0}:rate=25:duration={1} -f lavfi -i sine=duration={1} -preset ultrafast -pix_fmt yuv420p ""{2}""", size, seconds, video))
        Return video
    End Function

    ''' <summary>Pixel (x, y) of frame n, read by ffmpeg as BGRA.</summary>
    Private Shared Function Pixel(ByVal video As String, ByVal n As Integer, ByVal width As Integer, ByVal x As Integer, ByVal y As Integer) As Color
        Dim raw As String = video & n & ".bgra"
        ' Trimming from frame n and writing one frame dumps frame n alone as raw BGRA, four bytes
        ' a pixel, to a file named after the frame.
        Run("ffmpeg", String.Format("-y -i ""{0}"" -vf trim=start_frame={1} -frames:v 1 -f rawvideo -pix_fmt bgra ""{2}""", video, n, raw))
        ' The byte offset of pixel (x, y): (48, 36) in a 160-wide frame is (36 × 160 + 48) × 4 =
        ' 23232.
        Dim b As Byte() = File.ReadAllBytes(raw), i As Integer = (y * width + x) * 4
        ' In BGRA, blue is the first byte, green the second and red the third; alpha is ignored.
        Return Color.FromArgb(b(i + 2), b(i + 1), b(i))
    End Function

    ''' <summary>Runs the encoding to its end: its result and message.</summary>
    Private Shared Function Record(ByVal encoding As VideoEncoding, ByVal output As String, ByVal zoom As Double, ByVal startPos As TimeSpan, ByVal endPos As TimeSpan,
                                   ByVal logo As Bitmap, ByVal video As String, ByVal size As Size, ByVal acqList As List(Of DataAcq), ByVal gauges As List(Of Gauge)) As KeyValuePair(Of EncodageResult, String)
        Dim done As KeyValuePair(Of EncodageResult, String)? = Nothing
        AddHandler encoding.Completed, Sub(s, r, info) done = New KeyValuePair(Of EncodageResult, String)(r, info)
        encoding.Start(output, zoom, startPos, endPos, logo, TimeSpan.Zero, video, size, acqList, gauges)
        Dim until As Date = Now.AddSeconds(60)
        ' Pumps messages every 20 ms for up to 60 s; if no result arrives, done.Value throws and
        ' the test fails.
        While Not done.HasValue AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done.Value
    End Function

    <Fact>
    Public Sub RecordDrawsTheVisibleGaugesOnTheRangeAtTheZoomedSize()
        Dim video As String = MakeVideo("run.mp4", "320x240", 4), output As String = Path.Combine(_dir, "out.mp4")
        Dim form As Form1 = StartTests.StartForm()
        Dim ra1 As New Ra1File() With {.VideoPath = video}
        ' 41 samples 100 ms apart cover 0 to 4 s, the length of the video.
        For i As Integer = 0 To 40
            ra1.DataAcqList.Add(New DataAcq(CUInt(i * 100), New GeoCoordinate(4.5 + i * 0.00001, 43.9), 0, 0))
        Next
        Assert.True(ra1.SaveAs(Path.Combine(StartTests.GlobalPath("REMOTE_DEVICE_PATH"), "record.ra1")), Ra1File.GetLastError())

        ' The recording opened in the video panel links its video and sets up the gauges
        CType(StartTests.Member(form, "ToolStripButtonVideoPerf"), ToolStripButton).PerformClick()
        Dim panel As Control = StartTests.Member(form, "PanelVideoPerf1")
        ' The panel's selection handler is invoked directly with the recording's path, as picking
        ' the recording in its explorer would.
        panel.GetType().GetMethod("TreeViewExplorerMotionFile1_SelectedFileChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(panel, {Nothing, ra1.Path})
        Dim player As MediaPlayer = StartTests.Member(panel, "MediaPlayer1")
        Dim speed As GaugeSpeed = player.Gauges.OfType(Of GaugeSpeed).Single()
        speed.Visible = True
        ' The gauge sits at 30 % of the width and height, where the pixels are compared below.
        speed.LocationRatio = New PointF(0.3, 0.3)
        ' As Video > Record starts it with its settings: from 1 s to 3 s, half size, logo
        Dim settings As DialogVideoEncodingSettings = panel.GetType().GetField("_dialogVideoRecordSettings", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(panel)
        settings.EndPos = TimeSpan.FromSeconds(3)
        settings.StartPos = TimeSpan.FromSeconds(1)
        CType(StartTests.Member(settings, "ComboBoxResolution"), ComboBox).SelectedIndex = 1
        CType(StartTests.Member(settings, "CheckBoxLogo"), CheckBox).Checked = True
        Dim result = Record(New VideoEncoding, output, settings.Zoom, settings.StartPos, settings.EndPos, settings.LogoVideo, player.FileName, player.MediaVideoResolution,
                            CType(StartTests.Member(panel, "SelectedMotionFile"), Ra1File).DataAcqList, player.Gauges)
        form.Close()
        Assert.True(result.Key = EncodageResult.Succeeded, result.Value)

        ' From 1 s to 3 s at 25 frames a second gives 50 frames, at half of 320 × 240.
        Assert.Equal("160,120,50", Run("ffprobe", "-count_frames -select_streams v:0 -show_entries stream=width,height,nb_read_frames -of csv=p=0 """ & output & """"))
        ' Where the gauge is, the recorded frame at 1 s differs from the source frame at 1 s
        Dim a As Color = Pixel(output, 0, 160, 48, 36), b As Color = Pixel(video, 25, 320, 96, 72)
        ' The channel differences summed must exceed 60, so the gauge drawn there changed the
        ' colour.
        Assert.True(Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) > 60, a.ToString & " " & b.ToString)
    End Sub

    <Fact>
    Public Sub AbortedOrFailedRecordLeavesNoFile()
        Dim video As String = MakeVideo("long.mp4", "640x480", 10), output As String = Path.Combine(_dir, "aborted.mp4")
        Dim acqList As New List(Of DataAcq) From {New DataAcq(0, New GeoCoordinate(4.5, 43.9), 50, 0)}
        Dim encoding As New VideoEncoding
        ' Aborts once progress reaches 20, part way into the 10 s encoding.
        AddHandler encoding.ProgressChanged, Sub(s, value) If value >= 20 Then encoding.Abort()
        Assert.Equal(EncodageResult.Aborted, Record(encoding, output, 1, TimeSpan.Zero, TimeSpan.FromSeconds(10), Nothing, video, New Size(640, 480), acqList, New List(Of Gauge)).Key)
        ' The aborted encoding leaves no output file.
        Assert.False(File.Exists(output))
        ' ffmpeg knows no .xyz format: a failure telling why
        Dim failed = Record(New VideoEncoding, Path.Combine(_dir, "out.xyz"), 1, TimeSpan.Zero, TimeSpan.FromSeconds(1), Nothing, video, New Size(640, 480), acqList, New List(Of Gauge))
        Assert.Equal(EncodageResult.Failed, failed.Key)
        ' The failure message names the output file.
        Assert.Contains("out.xyz", failed.Value)
    End Sub
End Class
