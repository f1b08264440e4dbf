' Stand-in for ReMedia's FFmpegOverlay (a media library not to be had here). Debian's ffmpeg decodes the range
' into raw BGRA frames on a pipe; each frame is handed to the caller (FrameChanged) to be drawn on, then written
' to a second ffmpeg that scales it by the zoom and encodes it with the source's audio of the same range.

Namespace ReMedia

    Public Class FFmpegOverlay

        Public Event FrameChanged(ByVal sender As FFmpegOverlay, ByVal frame As Bitmap, ByVal position As TimeSpan)
        Public Event ProgressChanged(ByVal sender As FFmpegOverlay, ByVal value As Integer)

        Private ReadOnly _inputFilePath As String
        Private ReadOnly _errors As New Text.StringBuilder
        Private _errorMessage As String = String.Empty
        Private _aborted As Boolean
        Private _decoder As Process
        Private _encoder As Process

        Public Sub New(ByVal inputFilePath As String)
            _inputFilePath = inputFilePath
        End Sub

        Public Function GetErrorMessage() As String
            Return _errorMessage
        End Function

        ''' <summary>
        ''' Stops a running Overlay, which then returns False.
        ''' </summary>
        Public Sub AbortOverlay()
            _aborted = True
            Kill(_decoder)
            Kill(_encoder)
        End Sub

        ''' <summary>
        ''' Encodes startPos-endPos of the input into outputFilePath, the picture scaled by zoom. Blocks until
        ''' done; False on failure or abort (see GetErrorMessage).
        ''' </summary>
        Public Function Overlay(ByVal outputFilePath As String, ByVal startPos As TimeSpan, ByVal endPos As TimeSpan, ByVal zoom As Double) As Boolean
            _aborted = False
            _errorMessage = String.Empty
            _errors.Clear()

            Dim infos As New FFmpegMediaInfo
            If Not infos.OpenFile(_inputFilePath) OrElse infos.VideoResolution.Width <= 0 OrElse infos.VideoResolution.Height <= 0 Then
                _errorMessage = "Cannot read the video stream of " & _inputFilePath
                Return False
            End If

            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Dim w As Integer = infos.VideoResolution.Width, h As Integer = infos.VideoResolution.Height
            Dim fps As Double = infos.FrameRate
            Dim seek As String = String.Format(inv, "-ss {0:0.000}", startPos.TotalSeconds)
            Dim length As String = String.Format(inv, "-t {0:0.000}", (endPos - startPos).TotalSeconds)
            ' The encoders need even sizes.
            Dim outW As Integer = Math.Max(2, CInt(w * zoom / 2) * 2), outH As Integer = Math.Max(2, CInt(h * zoom / 2) * 2)
            Dim frameCount As Integer = Math.Max(1, CInt(Math.Ceiling((endPos - startPos).TotalSeconds * fps)))
            Dim frameSize As Integer = w * h * 4
            Dim buffer(frameSize - 1) As Byte
            Dim progress As Integer = -1

            Try
                _decoder = FFmpegTool.Start("ffmpeg", String.Format(inv, "-v error -nostdin {0} -i {1} {2} -map 0:v:0 -r {3:0.######} -f rawvideo -pix_fmt bgra -", seek, FFmpegTool.Quote(_inputFilePath), length, fps), False, _errors)
                _encoder = FFmpegTool.Start("ffmpeg", String.Format(inv, "-v error -y -f rawvideo -pix_fmt bgra -s {0}x{1} -r {2:0.######} -i - {3} {8} -i {4} -map 0:v:0 -map 1:a? -vf scale={5}:{6} -pix_fmt yuv420p {7}",
                                                                     w, h, fps, seek, FFmpegTool.Quote(_inputFilePath), outW, outH, FFmpegTool.Quote(outputFilePath), length), True, _errors)

                Using frame As New Bitmap(w, h, PixelFormat.Format32bppArgb)
                    Dim rect As New Rectangle(0, 0, w, h)
                    Dim index As Integer = 0

                    While Not _aborted AndAlso ReadFrame(_decoder.StandardOutput.BaseStream, buffer)
                        Dim data As BitmapData = frame.LockBits(rect, ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                        Marshal.Copy(buffer, 0, data.Scan0, frameSize)
                        frame.UnlockBits(data)

                        RaiseEvent FrameChanged(Me, frame, startPos + TimeSpan.FromSeconds(index / fps))

                        data = frame.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                        Marshal.Copy(data.Scan0, buffer, 0, frameSize)
                        frame.UnlockBits(data)
                        _encoder.StandardInput.BaseStream.Write(buffer, 0, frameSize)

                        index += 1
                        If Math.Min(99, index * 100 \ frameCount) <> progress Then
                            progress = Math.Min(99, index * 100 \ frameCount)
                            RaiseEvent ProgressChanged(Me, progress)
                        End If
                    End While
                End Using

                _encoder.StandardInput.Close()
                _decoder.WaitForExit()
                _encoder.WaitForExit()

                If _aborted Then
                    _errorMessage = "Encoding aborted"
                ElseIf _decoder.ExitCode <> 0 OrElse _encoder.ExitCode <> 0 Then
                    _errorMessage = "ffmpeg failed: " & _errors.ToString().Trim()
                Else
                    RaiseEvent ProgressChanged(Me, 100)
                    Return True
                End If

            Catch ex As Exception
                Kill(_decoder)
                Kill(_encoder)
                _errorMessage = If(_aborted, "Encoding aborted", ex.Message & " " & _errors.ToString().Trim())
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Fills buffer with one whole frame; False at the end of the stream.
        ''' </summary>
        Private Shared Function ReadFrame(ByVal stream As IO.Stream, ByVal buffer() As Byte) As Boolean
            Dim count As Integer = 0
            While count < buffer.Length
                Dim read As Integer = stream.Read(buffer, count, buffer.Length - count)
                If read <= 0 Then Return False
                count += read
            End While
            Return True
        End Function

        Private Shared Sub Kill(ByVal p As Process)
            Try
                If p IsNot Nothing AndAlso Not p.HasExited Then p.Kill()
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Namespace
