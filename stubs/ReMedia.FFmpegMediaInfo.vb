' Stand-in for ReMedia's FFmpegMediaInfo, FFmpegStreamType and Log (a media library not to be had here).
' The media properties are read by Debian's ffprobe.

Namespace ReMedia

    Public Enum FFmpegStreamType
        Unknown
        Video
        Audio
        Subtitle
        Data
        Attachment
    End Enum

    Public Class FFmpegStreamInfo
        Public Property StreamType As FFmpegStreamType
    End Class

    ''' <summary>
    ''' Properties of a media file, filled by OpenFile.
    ''' </summary>
    Public Class FFmpegMediaInfo
        Public ReadOnly Property Streams As New List(Of FFmpegStreamInfo)
        Public Property Duration As TimeSpan
        ''' <summary>Size of the first video stream.</summary>
        Public Property VideoResolution As Size
        ''' <summary>Frames per second of the first video stream (25 when unknown).</summary>
        Public Property FrameRate As Double = 25

        ''' <summary>
        ''' Reads the file's streams and duration; False when ffprobe cannot read it.
        ''' </summary>
        Public Function OpenFile(ByVal path As String) As Boolean
            Streams.Clear()
            Duration = TimeSpan.Zero
            VideoResolution = Size.Empty
            FrameRate = 25

            Dim output As String = Nothing
            If Not FFmpegTool.Run("ffprobe", "-v error -show_entries format=duration:stream=codec_type,width,height,avg_frame_rate -of flat " & FFmpegTool.Quote(path), output) Then Return False

            Dim video As Integer = -1
            ' Lines like: streams.stream.0.codec_type="video", streams.stream.0.width=320, format.duration="2.000000"
            For Each line As String In output.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                Dim pair() As String = line.Split(New Char() {"="c}, 2)
                If pair.Length < 2 Then Continue For
                Dim key() As String = pair(0).Split("."c)
                Dim value As String = pair(1).Trim(""""c)
                Dim number As Double
                Dim isNumber As Boolean = Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number)

                If key.Length = 2 AndAlso key(1) = "duration" Then
                    If isNumber Then Duration = TimeSpan.FromSeconds(number)
                ElseIf key.Length = 4 AndAlso key(0) = "streams" Then
                    Dim index As Integer = Integer.Parse(key(2), CultureInfo.InvariantCulture)
                    While Streams.Count <= index
                        Streams.Add(New FFmpegStreamInfo)
                    End While

                    Select Case key(3)
                        Case "codec_type"
                            Dim type As FFmpegStreamType
                            If Not [Enum].TryParse(value, True, type) Then type = FFmpegStreamType.Unknown
                            Streams(index).StreamType = type
                            If type = FFmpegStreamType.Video AndAlso video < 0 Then video = index
                        Case "width"
                            If index = video Then VideoResolution = New Size(CInt(number), VideoResolution.Height)
                        Case "height"
                            If index = video Then VideoResolution = New Size(VideoResolution.Width, CInt(number))
                        Case "avg_frame_rate"
                            Dim ratio() As String = value.Split("/"c)
                            Dim num, den As Double
                            If index = video AndAlso ratio.Length = 2 AndAlso Double.TryParse(ratio(0), NumberStyles.Float, CultureInfo.InvariantCulture, num) _
                               AndAlso Double.TryParse(ratio(1), NumberStyles.Float, CultureInfo.InvariantCulture, den) AndAlso num > 0 AndAlso den > 0 Then
                                FrameRate = num / den
                            End If
                    End Select
                End If
            Next

            Return Streams.Count > 0
        End Function
    End Class

    ''' <summary>
    ''' The media library's log; only held as a field type by its callers.
    ''' </summary>
    Public Class Log
    End Class

    ''' <summary>
    ''' Runs ffprobe / ffmpeg.
    ''' </summary>
    Friend Module FFmpegTool

        Friend Function Quote(ByVal path As String) As String
            Return """" & path.Replace("\", "\\").Replace("""", "\""") & """"
        End Function

        Friend Function Start(ByVal tool As String, ByVal arguments As String, ByVal input As Boolean, ByVal errors As Text.StringBuilder) As Process
            Dim info As New ProcessStartInfo(tool, arguments) With {.UseShellExecute = False, .CreateNoWindow = True,
                .RedirectStandardInput = input, .RedirectStandardOutput = Not input, .RedirectStandardError = True}
            Dim p As Process = Process.Start(info)
            AddHandler p.ErrorDataReceived, Sub(s, e)
                                                If e.Data Is Nothing Then Return
                                                SyncLock errors
                                                    errors.AppendLine(e.Data)
                                                End SyncLock
                                            End Sub
            p.BeginErrorReadLine()
            Return p
        End Function

        ''' <summary>
        ''' Runs the tool to its end; True when it exits with 0.
        ''' </summary>
        Friend Function Run(ByVal tool As String, ByVal arguments As String, ByRef output As String) As Boolean
            Try
                Using p As Process = Start(tool, arguments, False, New Text.StringBuilder)
                    output = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    Return p.ExitCode = 0
                End Using
            Catch ex As Exception
                output = String.Empty
                Return False
            End Try
        End Function

    End Module

End Namespace
