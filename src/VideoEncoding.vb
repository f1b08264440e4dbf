Option Compare Text

Imports ReMedia
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Burns a logo and gauge overlays into a video: Start stores the parameters and sizes the logo,
''' DoWork on the BackgroundWorker copies the visible gauges and runs FFmpegOverlay,
''' FFmpeg_FrameChanged draws on each frame it delivers, and RunWorkerCompleted removes failed
''' output and raises Completed.
''' </summary>
Public Class VideoEncoding ' Gestion de l'encodage des fichiers vidéos externes

    ''' <summary>
    ''' Its IsBusy flag stops a second Start while an encoding runs.
    ''' </summary>
    Friend WithEvents _encodingThread As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Info holds the encoder's error message only when Result is Failed and is empty otherwise.
    ''' </summary>
    Public Event Completed(ByVal sender As Object, ByVal Result As EncodageResult, ByVal Info As String)
    Public Event ProgressChanged(ByVal sender As Object, ByVal Value As Integer)
    ''' <summary>
    ''' Subscribers receive a clone of the drawn frame, not the bitmap the encoder writes.
    ''' </summary>
    Public Event FrameChanged(ByVal sender As Object, ByVal Frame As Bitmap)

    Private Const OVERLAY_LOGO_BORDER_RATIO As Single = 0.01 ' taille marge externe par rapport à la taille de la vidéo
    Private Const OVERLAY_LOGO_SIZE_RATIO As Single = 0.45 ' taille du logo par rapport à la taille de la vidéo

    Private OutputFilePath As String ' fichier de sortie
    Private Zoom As Double ' facteur de zoom
    Private StartPos, EndPos As TimeSpan
    Private LogoVideo As Bitmap
    Private LogoVideoRect As RectangleF

    Private TransparentGaugeBackground As Boolean ' indique si fond des jauges transparent
    Private InputFilePath As String ' fichier d'entrée
    Private InputFileResolution As Size ' résolution du fichier d'entrée
    ''' <summary>
    ''' Subtracted from each frame position to find the matching data timestamp.
    ''' </summary>
    Private SynchroVideo As TimeSpan ' décalage vidéo en milliseconde
    ''' <summary>
    ''' FrameChanged takes the first point whose Timestamp reaches the frame time, so the list is
    ''' read as ordered by Timestamp.
    ''' </summary>
    Private DataAcqList As New List(Of DataAcq) ' liste des points acquis
    Private GaugeList As List(Of Gauge) ' liste des jauges
    Private Context As System.Threading.SynchronizationContext
    Private TmpFilePath As String

    Public EnableFrameEvent As Boolean = False

    Private WithEvents FFmpeg As ReMedia.FFmpegOverlay ' encodage
    Private WithEvents FFmpegLog As ReMedia.Log

    ''' <summary>
    ''' Built in DoWork and read by FFmpeg_FrameChanged. The gauges are separate copies, so the
    ''' gauges in GaugeList are never redrawn by the encoding.
    ''' </summary>
    Private _recordGaugeList As List(Of Gauge) ' liste des jauges pour l'encodage 

    ''' <summary>
    ''' Start replaces all five filters and resets _filterCoef to 1, so no filter state carries over
    ''' from a previous encoding.
    ''' </summary>
    Private _filterAngle As New FilterLowPass
    Private _filterAccel As New FilterLowPass
    Private _filterSpeed As New FilterLowPass
    Private _filterLatitude As New FilterLowPass
    Private _filterLongitude As New FilterLowPass
    Private _filterCoef As Integer = 1

    ''' <summary>
    ''' Returns silently when an encoding is already running or GaugeList is Nothing, and exceptions
    ''' are only traced, so in those cases Completed is never raised.
    ''' </summary>
    Public Sub Start(ByVal OutputFilePath As String, _
                     ByVal Zoom As Double, _
                     ByVal StartPos As TimeSpan, _
                     ByVal EndPos As TimeSpan, _
                     ByVal LogoVideo As Bitmap, _
                     ByVal SynchroVideo As TimeSpan, _
                     ByVal InputFilePath As String, _
                     ByVal InputFileResolution As Size, _
                     ByVal dataAcqList As List(Of DataAcq), _
                     ByVal GaugeList As List(Of Gauge) _
                     )
        Try
            If _encodingThread.IsBusy = True Then Return

            ' vérifie que la liste des jauges n'est pas vide
            If GaugeList Is Nothing Then Return

            ' mémorise le contexte de synchronisation
            Context = System.Threading.SynchronizationContext.Current

            ' paramètres de l'encodage
            Me.InputFilePath = InputFilePath
            Me.InputFileResolution = InputFileResolution
            Me.OutputFilePath = OutputFilePath
            Me.Zoom = Zoom
            Me.StartPos = StartPos
            Me.EndPos = EndPos
            Me.SynchroVideo = SynchroVideo
            Me.DataAcqList = dataAcqList
            Me.GaugeList = GaugeList
            Me.TransparentGaugeBackground = TransparentGaugeBackground
            ' Abort does nothing while this is Nothing, which lasts until DoWork creates the new
            ' encoder.
            FFmpeg = Nothing ' l'encodeur d'un encodage précédent ne sert plus

            If LogoVideo IsNot Nothing Then

                ' taille final du logo en fonction des dimensions de la vidéo
                Dim min As Integer = Math.Min(InputFileResolution.Width, InputFileResolution.Height) ' taille angle minimale de la vidéo
                ' For a 1920x1080 input, min is 1080 and the target logo width is 1080 * 0.45 =
                ' 486; a 200 px wide logo gets a zoom of 2.43 and a border of 10.8 px. The height
                ' uses the same factor, so the logo keeps its aspect ratio.
                Dim zoomLogo As Single = (min * OVERLAY_LOGO_SIZE_RATIO) / CSng(LogoVideo.Width) ' facteur de zoom pour dimensionner le logo
                Dim border As Single = min * OVERLAY_LOGO_BORDER_RATIO ' taille marge externe en pixel du logo

                ' calcule la taille du logo
                Me.LogoVideoRect.Width = LogoVideo.Width * zoomLogo
                Me.LogoVideoRect.Height = LogoVideo.Height * zoomLogo

                ' position du logo
                Me.LogoVideoRect.X = Me.InputFileResolution.Width - LogoVideoRect.Width - border
                Me.LogoVideoRect.Y = border

                ' redimensionne le logo
                Me.LogoVideo = Utils.ResizeImage(LogoVideo, CInt(Me.LogoVideoRect.Width), CInt(Me.LogoVideoRect.Height))
            Else
                Me.LogoVideo = Nothing
            End If

            ' reset du filtre
            _filterAngle = New FilterLowPass
            _filterAccel = New FilterLowPass
            _filterSpeed = New FilterLowPass
            _filterLatitude = New FilterLowPass
            _filterLongitude = New FilterLowPass
            _filterCoef = 1

            ' configure le thread
            _encodingThread.WorkerReportsProgress = True
            ' Cancellation support is required for CancelAsync in Abort, and progress support for
            ' ReportProgress in FFmpeg_ProgressChanged.
            _encodingThread.WorkerSupportsCancellation = True

            ' démarrage de l'encodage
            _encodingThread.RunWorkerAsync()

        Catch ex As Exception
            Trace.WriteLine("VideoEncoding.Start - Exception : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the encoder first so that Overlay returns, then flags cancellation so that DoWork
    ''' reports Aborted.
    ''' </summary>
    Public Sub Abort()
        Try
            If _encodingThread.IsBusy = False Then Return
            If FFmpeg Is Nothing Then Return
            FFmpeg.AbortOverlay()
            _encodingThread.CancelAsync()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub _encodingThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _encodingThread.DoWork
        Try
            ' This default becomes Failed if Overlay returns False or throws, and becomes Aborted
            ' when cancellation is pending at the end.
            e.Result = EncodageResult.Succeeded

            ' crée une copie des jauges pour l'encodage
            _recordGaugeList = New List(Of Gauge)
            ' Only visible gauges of the six listed types are copied. Each copy keeps the source's
            ' scale and location ratio, and the speed, chrono and map copies also receive their
            ' max speed, results or map.
            For Each srcGauge As Gauge In GaugeList

                If srcGauge.Visible = False Then
                    Continue For
                End If

                Dim g As Gauge
                ' recopie la jauge
                Select Case srcGauge.GetType
                    Case GetType(GaugeAngle)
                        g = New GaugeAngle()

                    Case GetType(GaugeAccel)
                        g = New GaugeAccel()

                    Case GetType(GaugeSpeed)
                        g = New GaugeSpeed(DirectCast(srcGauge, GaugeSpeed).MaxSpeed)

                    Case GetType(GaugeChrono)
                        g = New GaugeChrono(DirectCast(srcGauge, GaugeChrono).ChronoResults)

                    Case GetType(GaugeMap)
                        g = New GaugeMap(DirectCast(srcGauge, GaugeMap).Map)

                    Case GetType(GaugeAccel2d)
                        g = New GaugeAccel2d()

                    Case Else
                        Continue For
                End Select

                ' Each copy is laid out against the full input frame size, starting at the origin,
                ' rather than against the on-screen display.
                g.DisplayBounds = New Rectangle(Point.Empty, InputFileResolution)
                g.Scale = srcGauge.Scale
                g.LocationRatio = srcGauge.LocationRatio

                ' maj des propriétés internes de la jauge (image de fond, taille)
                g.ShowInternal()
                g.Refresh()

                ' ajoute la jauge à la liste pour l'encodage
                _recordGaugeList.Add(g)
            Next

            ' Assigning the WithEvents field hooks FFmpeg_FrameChanged and FFmpeg_ProgressChanged
            ' to this encoder.
            FFmpeg = New ReMedia.FFmpegOverlay(InputFilePath)

            ' début de l'encodage
            If FFmpeg.Overlay(OutputFilePath, StartPos, EndPos, Zoom) = False Then
                e.Result = EncodageResult.Failed
            End If

            Trace.WriteLine("End Overlay")

        Catch ex As Exception
            ' Returning here skips the cancellation check, so an exception reports Failed even
            ' after Abort.
            Trace.WriteLine("VideoEncoding._encodingThread_DoWork - Exception : " & ex.Message)
            e.Result = EncodageResult.Failed
            Return
        End Try

        ' r=annulation de l'encodage
        If _encodingThread.CancellationPending = True Then
            e.Result = EncodageResult.Aborted
            Return
        End If
    End Sub

    Private Sub _encodingThread_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _encodingThread.ProgressChanged
        RaiseEvent ProgressChanged(Me, e.ProgressPercentage)
    End Sub

    ''' <summary>
    ''' Deletes the output file when the result is Failed or Aborted, but only when DoWork got far
    ''' enough to create an encoder.
    ''' </summary>
    Private Sub _encodingThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _encodingThread.RunWorkerCompleted
        Try
            If FFmpeg Is Nothing Then Exit Try

            ' supprime le fichier si annulation - message indiquant que c'est un échec ??
            If CInt(e.Result) <> EncodageResult.Succeeded Then
                If IO.File.Exists(OutputFilePath) Then IO.File.Delete(OutputFilePath)
            End If
        Catch ex As Exception
            Trace.WriteLine("VideoEncoding._encodingThread_RunWorkerCompleted - Exception : " & ex.Message)
        End Try

        Dim result As EncodageResult = e.Result

        ' The error text is taken from the encoder only for a failure that happened after the
        ' encoder existed.
        RaiseEvent Completed(Me, result, If(result = EncodageResult.Failed AndAlso FFmpeg IsNot Nothing, FFmpeg.GetErrorMessage, String.Empty))
    End Sub

    ''' <summary>
    ''' For each frame it draws the logo, then each gauge set from the data point at the frame time,
    ''' then publishes a clone. Exceptions are traced, and the frame keeps whatever was already
    ''' drawn.
    ''' </summary>
    Private Sub FFmpeg_FrameChanged(sender As ReMedia.FFmpegOverlay, FrameBitmap As System.Drawing.Bitmap, currentPosition As System.TimeSpan) Handles FFmpeg.FrameChanged
        Dim i As Integer = 0

        ' calcule time interval
        Dim millisec As UInt32 = Math.Max(0, currentPosition.TotalMilliseconds - Me.SynchroVideo.TotalMilliseconds)

        Try
            ' vérifier si image dispo ?????
            If FrameBitmap Is Nothing Then
                Return
            End If

            ' ajoute le logo à la vidéo
            If LogoVideo IsNot Nothing Then
                Using g As Graphics = Graphics.FromImage(FrameBitmap)
                    g.DrawImage(LogoVideo, LogoVideoRect.X, LogoVideoRect.Y)
                End Using
            End If

            ' ajoute les jauges
            If _recordGaugeList IsNot Nothing Then
                ' cherche l'indice du point dans la liste ayant une valeur de time stamp superiere
                While DataAcqList(i).Timestamp < millisec AndAlso i < DataAcqList.Count - 1
                    i += 1
                End While
                ' filtre 
                Dim angle As Double = _filterAngle.Update(DataAcqList(i).Angle, _filterCoef)
                Dim accel As Double = _filterAccel.Update(DataAcqList(i).Accel, _filterCoef)
                Dim speed As Double = _filterSpeed.Update(DataAcqList(i).Speed, _filterCoef)
                Dim coordinate As New Gps.GeoCoordinate

                coordinate.Latitude = _filterLatitude.Update(DataAcqList(i).Coordinate.Latitude, _filterCoef)
                coordinate.Longitude = _filterLongitude.Update(DataAcqList(i).Coordinate.Longitude, _filterCoef)

                ' Every frame after the first passes 2 to the filters.
                _filterCoef = 2

                ' met à jour les jauges
                For Each g As Gauge In _recordGaugeList
                    Select Case g.GetType
                        Case GetType(GaugeAngle)
                            CType(g, GaugeAngle).SetAngle(CSng(angle))
                        Case GetType(GaugeAccel)
                            CType(g, GaugeAccel).SetAccel(CSng(accel))
                        Case GetType(GaugeSpeed)
                            CType(g, GaugeSpeed).SetSpeed(CSng(speed))
                        Case GetType(GaugeChrono)
                            CType(g, GaugeChrono).SetTimestamp(millisec)
                        Case GetType(GaugeMap)
                            ' Places marker 0 in red at the filtered coordinate.
                            CType(g, GaugeMap).SetMarkerLocation(0, coordinate, Color.Red)

                        Case GetType(GaugeAccel2d)
                            ' Only the first axis carries the filtered acceleration; the second is
                            ' always 0.
                            CType(g, GaugeAccel2d).SetAccel(CSng(accel), 0)
                        Case Else
                            Continue For
                    End Select
                    ' dessine la jauge sur l'image
                    g.DrawToBitmap(FrameBitmap, g.Location)

                Next
            End If

            ' affiche la frame en cours
            RaiseEvent FrameChanged(Me, FrameBitmap.Clone)

        Catch ex As Exception
            Trace.WriteLine("VideoEncoding.FFmpeg_FrameChanged - Exception : " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The worker delivers this value to _encodingThread_ProgressChanged, which raises it again as
    ''' this class's ProgressChanged.
    ''' </summary>
    Private Sub FFmpeg_ProgressChanged(ByVal sender As ReMedia.FFmpegOverlay, ByVal value As Integer) Handles FFmpeg.ProgressChanged
        ' remonte l'event au thread appelant
        _encodingThread.ReportProgress(value)
    End Sub

    Private Function ReplaceColor(img As Bitmap, oldColor As Color, newcolor As Color) As Bitmap
        Dim changed As Boolean = False

        Dim lockBmp As BitmapData = img.LockBits(New Rectangle(0, 0, img.Width, img.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Dim startInfo As IntPtr = lockBmp.Scan0
        Dim len As Integer = Math.Abs(lockBmp.Stride) * img.Height
        Dim bytes(len - 1) As Byte

        Marshal.Copy(startInfo, bytes, 0, len)

        Const pixelSize As Integer = 4

        For i As Integer = 0 To bytes.Length - pixelSize - 1 Step pixelSize
            Dim c As Color = Color.FromArgb(bytes(i + 3), bytes(i + 2), bytes(i + 1), bytes(i))
            If c.A > 0 And c.ToArgb = oldColor.ToArgb Then
                bytes(i + 3) = newcolor.A
                bytes(i + 2) = newcolor.R
                bytes(i + 1) = newcolor.G
                bytes(i) = newcolor.B
                changed = True
            End If
        Next

        If changed Then Marshal.Copy(bytes, 0, startInfo, len)
        img.UnlockBits(lockBmp)
        Return New Bitmap(img)
    End Function
End Class
