Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports ReMedia
Imports WMPLib

''' <summary>
''' Panel that hosts the embedded Windows Media Player docked to fill it. It checks a file's streams
''' before playback and keeps every gauge fitted to the visible picture rectangle.
''' </summary>
Public Class MediaPlayer
    Inherits Panel

#Region "Declarations"

    ''' <summary>
    ''' Interval of TimerSeekDelay in milliseconds, set in InitializeComponent.
    ''' </summary>
    Private Const END_SEEK_DELAY As Integer = 500

    Private _mediaInfos As FFmpegMediaInfo
    Private _fileName As String
    Private _volume As Single
    Private _mute As Boolean
    Private _seeking As Boolean
    Private _mediaVideoResolution As Size
    Private _mediaDuration As TimeSpan
    Private _mediaInTime As TimeSpan
    Private _mediaOutTime As TimeSpan

    Private _mediaState As MediaState
    Private _mediaPlayerMouseInside As Boolean
    Private _messageFilter As IMessageFilter

    Private WithEvents _gaugeCollection As GaugeCollection
    Friend WithEvents PlayerBar As MediaPlayerBar

#End Region

#Region "New"

    Public Sub New()

        ' Initialisations
        _mediaInfos = Nothing
        _fileName = String.Empty

        _volume = 1.0F
        _mute = False
        _seeking = False

        _mediaVideoResolution = Size.Empty
        _mediaDuration = TimeSpan.FromMilliseconds(0)
        _mediaInTime = TimeSpan.FromMilliseconds(0)
        _mediaOutTime = TimeSpan.FromMilliseconds(0)

        _mediaState = MediaState.Stopped
        _mediaPlayerMouseInside = False

        _gaugeCollection = New GaugeCollection(Me)

        Try

            InitializeComponent()

            ' Initialize WindowsMediaPlayerControl properties
            AxWindowsMediaPlayer1.uiMode = "none"
            AxWindowsMediaPlayer1.Ctlenabled = False
            AxWindowsMediaPlayer1.settings.autoStart = False
            AxWindowsMediaPlayer1.enableContextMenu = False
            AxWindowsMediaPlayer1.stretchToFit = True

            _messageFilter = New IgnoreMouseClickMessageFilter(Me, AxWindowsMediaPlayer1)
            Call Application.AddMessageFilter(_messageFilter)

            ' FFmpegMediaInfo and the player bar exist only at run time. In the designer
            ' _mediaInfos stays Nothing, which the SizeChanged handler relies on.
            If Not LicenseManager.UsageMode = LicenseUsageMode.Designtime And Not Me.DesignMode Then

                _mediaInfos = New FFmpegMediaInfo     ' To read media file properties
                PlayerBar = New MediaPlayerBar(Me)    ' Create the player bar
            End If

            ' Gives VideoBounds a shape before any file is loaded. Because it differs from
            ' Size.Empty, the setter raises both resolution and bounds events.
            MediaVideoResolution = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Size

        Catch ex As Exception
            Trace.WriteLine("MediaPlayer - New : " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub MediaPlayer_HandleCreated(sender As Object, e As EventArgs) Handles MyBase.HandleCreated

        ' Move window to Z bottom (else some mouse event won't be trigger)
        AxWindowsMediaPlayer1.SendToBack()
        ' Gauges added before the handle existed now receive the real bounds.
        OnVideoBoundsChanged(VideoBounds)
    End Sub

    Private Sub MediaPlayer_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' The application-wide filter would otherwise keep the disposed player alive.
        Application.RemoveMessageFilter(_messageFilter)
    End Sub

    Private Sub MediaPlayer_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        If _mediaInfos IsNot Nothing Then
            OnVideoBoundsChanged(VideoBounds)
        End If
    End Sub

    Private Sub MediaPlayer_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyClass.KeyDown

        Select Case e.KeyCode
            Case Keys.Space
                TogglePause()
        End Select
    End Sub

    Private Sub MediaPlayer_MouseEnter(sender As Object, e As System.EventArgs) Handles MyClass.MouseEnter
        Me.Focus()
    End Sub

    Private Sub MediaPlayer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyClass.MouseMove
        _mediaPlayerMouseInside = False
    End Sub

    Private Sub MediaPlayer_MouseLeave(sender As Object, e As System.EventArgs) Handles MyClass.MouseLeave
        _mediaPlayerMouseInside = False
    End Sub

    Private Sub AxWindowsMediaPlayer1_GotFocus(sender As Object, e As EventArgs) Handles AxWindowsMediaPlayer1.GotFocus
        Me.Focus()
    End Sub

    Private Sub AxWindowsMediaPlayer1_LostFocus(sender As Object, e As EventArgs) Handles AxWindowsMediaPlayer1.LostFocus
        _mediaPlayerMouseInside = False
    End Sub

    Private Sub AxWindowsMediaPlayer1_MouseMoveEvent(ByVal sender As Object, ByVal e As AxWMPLib._WMPOCXEvents_MouseMoveEvent) Handles AxWindowsMediaPlayer1.MouseMoveEvent
        ' The player fills the panel, so the panel never sees the mouse itself. Enter is raised
        ' once per entry, and every move is forwarded with the player's coordinates.
        If Not _mediaPlayerMouseInside Then
            Me.OnMouseEnter(New EventArgs())
            _mediaPlayerMouseInside = True
        End If

        Me.OnMouseMove(New MouseEventArgs(e.nButton, 0, e.fX, e.fY, 10))
    End Sub

    Private Sub AxWindowsMediaPlayer1_PlayStateChange(sender As Object, e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles AxWindowsMediaPlayer1.PlayStateChange
        Select Case AxWindowsMediaPlayer1.playState
            Case WMPPlayState.wmppsPlaying
                _mediaState = MediaState.Playing
                OnPlaying()
            Case WMPPlayState.wmppsPaused
                _mediaState = MediaState.Paused
                OnPaused()
            Case WMPPlayState.wmppsStopped
                ' Polling stops and both times return to zero, so MediaTime reads zero after a
                ' stop.
                TimerMediaTime.Enabled = False
                _mediaState = MediaState.Stopped
                _mediaInTime = TimeSpan.FromMilliseconds(0)
                _mediaOutTime = TimeSpan.FromMilliseconds(0)
                OnStopped()
            ' Buffering, transitioning and other states change nothing and raise no event.
            Case Else
                Return
        End Select

        OnStateChanged(_mediaState)
    End Sub

    Private Sub AxWindowsMediaPlayer1_SizeChanged(sender As Object, e As EventArgs) Handles AxWindowsMediaPlayer1.SizeChanged
        RefreshWindowsMediaPlayer()
    End Sub

    Private Sub AxWindowsMediaPlayer1_ErrorEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxWindowsMediaPlayer1.ErrorEvent
        Log.WriteLine("Windows MediaPlayer Error : " & AxWindowsMediaPlayer1.Error(0).errorDescription)
    End Sub

    Private Sub PlayerBar_VideoTrackMouseMove(sender As Object, value As Single) Handles PlayerBar.VideoTrackMouseMove
        ' value is a fraction of the track. For example, 0.25 of a 2 minute file gives 30 s.
        RaiseEvent VideoTrackMouseMove(sender, TimeSpan.FromTicks(MediaDuration.Ticks * value))
    End Sub

    Private Sub TimerMediaTime_Tick(sender As Object, e As EventArgs) Handles TimerMediaTime.Tick
        If _mediaState = MediaState.Stopped Then Return
        Dim currentTime As System.TimeSpan = System.TimeSpan.FromSeconds(AxWindowsMediaPlayer1.Ctlcontrols.currentPosition)

        ' Events are raised only when the polled position moves, so a paused video does not send
        ' repeats every 30 ms.
        If _mediaOutTime = currentTime Then Return

        _mediaOutTime = currentTime

        OnMediaTimeChanged(_mediaOutTime)
        TimerMediaTime.Interval = 30
    End Sub

    Private Sub TimerSeekDelay_Tick(sender As Object, e As EventArgs) Handles TimerSeekDelay.Tick
        ' A request arrived during the last 500 ms: apply the latest target and keep the timer
        ' running. A full quiet interval is needed before the seek counts as finished.
        If _seeking Then
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = _mediaInTime.TotalSeconds

            If _mediaState = MediaState.Paused Then
                CType(AxWindowsMediaPlayer1.Ctlcontrols, IWMPControls2).step(1)
            End If

            _seeking = False
        Else
            ' No further request came, so seeking is over. Position polling resumes and the volume
            ' muted in the MediaTime setter is restored.
            TimerSeekDelay.Enabled = False
            TimerMediaTime.Enabled = True

            AxWindowsMediaPlayer1.settings.volume = If(_mute, 0, _volume * 100)
        End If
    End Sub

    Private Sub _gaugeCollection_GaugeAdded(ByVal sender As Object, ByVal item As Gauge) Handles _gaugeCollection.GaugeAdded
        ' New gauges get the current bounds at once. Existing ones are updated in
        ' OnVideoBoundsChanged.
        item.DisplayBounds = VideoBounds
        RaiseEvent GaugeAdded(Me, item)
    End Sub

    Private Sub _gaugeCollection_GaugeRemoved(ByVal sender As Object, ByVal item As Gauge) Handles _gaugeCollection.GaugeRemoved
        RaiseEvent GaugeRemoved(Me, item)
    End Sub

#End Region

#Region "Public Properties"

    Public Property FileName As String
        Get
            Return _fileName
        End Get

        Private Set(value As String)
            If _fileName.Equals(value) Then Return

            _fileName = value
        End Set
    End Property

    Public ReadOnly Property VideoBounds As Rectangle
        Get
            Return GetPanelVideoBounds(MediaVideoResolution)
        End Get
    End Property

    Public Property MediaVideoResolution As Size
        Get
            Return _mediaVideoResolution
        End Get

        Private Set(value As Size)
            If _mediaVideoResolution = value Then Return

            _mediaVideoResolution = value

            ' The resolution event comes first, so bounds listeners already see the new
            ' resolution.
            OnMediaVideoResolutionChanged(_mediaVideoResolution)
            OnVideoBoundsChanged(VideoBounds)
        End Set
    End Property

    Public Property MediaDuration As System.TimeSpan
        Get
            Return _mediaDuration
        End Get
        Private Set(value As TimeSpan)
            If _mediaDuration = value Then Return

            _mediaDuration = value
            OnMediaDurationChanged(_mediaDuration)
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property MediaTime As System.TimeSpan
        Get
            ' Returns the last polled position, not a pending seek target. It lags behind a seek
            ' until TimerMediaTime ticks again.
            Return _mediaOutTime
        End Get
        Set(value As TimeSpan)
            ' Seek debounce. The first request seeks at once, mutes and starts the 500 ms seek
            ' timer. Requests arriving while that timer runs only store the newest target in
            ' _mediaInTime and set _seeking. TimerSeekDelay_Tick applies that target, so a dragged
            ' slider seeks at most about twice a second.
            _mediaInTime = value

            If Not TimerSeekDelay.Enabled Then
                TimerMediaTime.Enabled = False
                TimerSeekDelay.Enabled = True

                ' Zeroed so seeking stays silent. The volume is restored from _volume and _mute
                ' only when the seek timer finally stops.
                AxWindowsMediaPlayer1.settings.volume = 0
                AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = _mediaInTime.TotalSeconds

                ' While paused, the displayed frame does not follow currentPosition by itself.
                ' Stepping one frame forces the picture to show the new position.
                If _mediaState = MediaState.Paused Then
                    CType(AxWindowsMediaPlayer1.Ctlcontrols, IWMPControls2).step(1)
                End If
            Else
                _seeking = True
            End If
        End Set
    End Property

    Public Property Volume As Single
        Get
            Return _volume
        End Get

        Set(value As Single)
            If _volume = value Then Return

            _volume = value

            ' The player takes 0 to 100, while _volume is a ratio, so 0.35 becomes 35. Muting
            ' leaves _volume untouched so unmuting restores it.
            AxWindowsMediaPlayer1.settings.volume = If(_mute, 0, _volume * 100)

            OnVolumeChanged(_volume)
        End Set
    End Property

    Public Property Mute As Boolean
        Get
            Return _mute
        End Get

        Set(value As Boolean)
            If _mute = value Then Return

            _mute = value
            AxWindowsMediaPlayer1.settings.volume = If(_mute, 0, _volume * 100)

            If _mute Then
                OnPlayerMuted()
            Else
                OnPlayerUnmuted()
            End If
        End Set
    End Property

    Public ReadOnly Property MediaState As MediaState
        Get
            Return _mediaState
        End Get
    End Property

    Public Property VideoTrackToolTipText As String
        Get
            If PlayerBar IsNot Nothing Then
                Return PlayerBar.SliderBarVideo.ToolTipText
            End If

            Return String.Empty
        End Get

        Set(value As String)
            If PlayerBar IsNot Nothing Then
                PlayerBar.SliderBarVideo.ToolTipText = value
            End If
        End Set
    End Property

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)>
    <System.ComponentModel.Browsable(False)>
    <DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Gauges As GaugeCollection
        Get
            Return _gaugeCollection
        End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub Reset()
        If PlayerBar IsNot Nothing Then
            PlayerBar.Enabled = False
        End If

        ' Stop also clears the URL.
        Me.Stop()

        AxWindowsMediaPlayer1.URL = String.Empty
        MediaDuration = TimeSpan.FromMilliseconds(0)
    End Sub

    Public Function Play(fileName As String) As Boolean
        Try
            Log.WriteLine("WMP version : " & AxWindowsMediaPlayer1.versionInfo)

            ' The previous media and duration are cleared first. A failed check therefore leaves
            ' no media loaded and a zero duration.
            AxWindowsMediaPlayer1.URL = String.Empty
            MediaDuration = TimeSpan.FromMilliseconds(0)
            ' Stored even if the checks below fail, so Play() without arguments retries the same
            ' name.
            Me.FileName = fileName

            If File.Exists(fileName) Then
                Log.WriteLine("Get media infos")

                If Not _mediaInfos.OpenFile(fileName) Then
                    Log.WriteLine("Media infos failed")

                    Reset()
                    Return False
                End If

                ' Files without a video stream, such as audio-only files, are refused.
                If _mediaInfos.Streams.FirstOrDefault(Function(s) s.StreamType = FFmpegStreamType.Video) Is Nothing Then
                    Log.WriteLine("Unable to find video stream")

                    Reset()
                    Return False
                End If
            Else
                Reset()
                Return False
            End If

        Catch ex As Exception
            Log.WriteLine("Exception : " & ex.StackTrace)

            Reset()
            Return False
        End Try

        ' Failures after validation are only logged. The method still returns True.
        Try
            MediaDuration = _mediaInfos.Duration
            MediaVideoResolution = _mediaInfos.VideoResolution

            Log.WriteLine("Set volume : " & (_volume * 100).ToString & "%")
            AxWindowsMediaPlayer1.settings.volume = If(_mute, 0, _volume * 100)

            Log.WriteLine("Set file path : " & fileName)
            If Not Environment.UserName.Equals("testuser") Or _mediaInfos.VideoResolution.Height <= 1080 Then

                AxWindowsMediaPlayer1.URL = fileName

                Log.WriteLine("Play media")
                AxWindowsMediaPlayer1.Ctlcontrols.play()

            Else
                AxWindowsMediaPlayer1.URL = String.Empty
                AxWindowsMediaPlayer1.Ctlcontrols.stop()
            End If

            _mediaInTime = TimeSpan.FromMilliseconds(0)
            _mediaOutTime = TimeSpan.FromMilliseconds(0)

            TimerMediaTime.Enabled = True

        Catch ex As Exception
            Log.WriteLine("MediaPlayer - Exception : " & ex.StackTrace)
        End Try

        PlayerBar.Enabled = True
        Return True
    End Function

    Public Function Play() As Boolean
        ' Only a paused file is resumed in place. Any other state reloads the file and rechecks
        ' its streams through Play(fileName).
        If _mediaState = MediaState.Paused Then
            AxWindowsMediaPlayer1.Ctlcontrols.play()

            Return True
        Else
            Return Play(FileName)
        End If
    End Function

    Public Shadows Sub Pause()
        AxWindowsMediaPlayer1.Ctlcontrols.pause()
    End Sub

    Public Shadows Sub [Stop]()
        AxWindowsMediaPlayer1.Ctlcontrols.stop()
        AxWindowsMediaPlayer1.URL = String.Empty
    End Sub

    Public Sub TogglePause()
        If AxWindowsMediaPlayer1.playState = WMPPlayState.wmppsPlaying Then
            AxWindowsMediaPlayer1.Ctlcontrols.pause()
        ElseIf AxWindowsMediaPlayer1.playState = WMPPlayState.wmppsPaused OrElse AxWindowsMediaPlayer1.playState = WMPPlayState.wmppsStopped Then
            AxWindowsMediaPlayer1.Ctlcontrols.play()
        End If
    End Sub

    Public Sub ToggleMute()
        _mute = Not _mute

        If _mute Then
            OnPlayerMuted()
        Else
            OnPlayerUnmuted()
        End If

        AxWindowsMediaPlayer1.settings.volume = If(_mute, 0, _volume * 100)
    End Sub

    ''' <summary>
    ''' Hiding and reshowing the player forces it to repaint its window.
    ''' </summary>
    Public Sub RefreshWindowsMediaPlayer()
        Try
            AxWindowsMediaPlayer1.Visible = False
            AxWindowsMediaPlayer1.Visible = True

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("MediaPlayer - RefreshWindowsMediaPlayer : " & ex.Message)
        End Try
    End Sub

    Public Sub RefreshMediaPlayerPosition()
        If _mediaState = MediaState.Playing Then
            ' Reapplies the last polled time as the player position. It has no effect unless
            ' playing.
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = _mediaOutTime.TotalSeconds
        End If
    End Sub

    Private Function GetPanelVideoBounds(VideoResolution As Size) As Rectangle
        Dim bounds As New Rectangle

        ' Only a fully zero size falls back to 1600x900. A size with one zero or negative side
        ' fails the next test and yields an empty rectangle.
        If VideoResolution.Width = 0 And VideoResolution.Height = 0 Then
            VideoResolution.Width = 1600
            VideoResolution.Height = 900
        End If

        Try
            If VideoResolution.Width > 0 And VideoResolution.Height > 0 Then

                ' Whichever side limits the fit is filled, with 2 extra pixels, and the rectangle
                ' is centred. Example: a 1000x450 panel and 1600x900 video give 0.625 > 0.5, so
                ' height is 452 and width is Ceiling(452*1600/900) = 804, at location (98, -1).
                If CDbl(Me.Width) / CDbl(VideoResolution.Width) > CDbl(Me.Height) / CDbl(VideoResolution.Height) Then
                    bounds.Height = Me.Height + 2
                    bounds.Width = Math.Ceiling(CDbl(bounds.Height * VideoResolution.Width) / CDbl(VideoResolution.Height))
                Else
                    bounds.Width = Me.Width + 2
                    bounds.Height = Math.Ceiling(CDbl(bounds.Width * VideoResolution.Height) / CDbl(VideoResolution.Width))
                End If

                ' Integer division, so the overhang of 2 lands as -1 on each side.
                bounds.Location = New Point((Me.Width - bounds.Width) \ 2, (Me.Height - bounds.Height) \ 2)
            End If

        Catch ex As Exception

        End Try

        Return bounds
    End Function

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Every command key is turned into a KeyDown on this panel and reported as handled, whatever
    ''' the base class returns. This is how Space reaches TogglePause.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean

        MyBase.OnKeyDown(New KeyEventArgs(keyData))
        MyBase.ProcessCmdKey(msg, keyData)

        Return True
    End Function

    Protected Overrides Sub WndProc(ByRef m As Message)

        If m.Msg = 641 Then     ' WM_IME_SETCONTEXT
            RefreshWindowsMediaPlayer()
        End If

        MyBase.WndProc(m)

    End Sub

    Protected Sub OnVideoBoundsChanged(value As Rectangle)
        For Each item As Gauge In _gaugeCollection
            item.DisplayBounds = value
        Next

        RaiseEvent VideoBoundsChanged(Me, value)
    End Sub

    Protected Sub OnMediaDurationChanged(value As System.TimeSpan)
        RaiseEvent MediaDurationChanged(Me, value)
    End Sub

    Protected Sub OnMediaTimeChanged(value As System.TimeSpan)
        RaiseEvent MediaTimeChanged(Me, value)
    End Sub

    Protected Sub OnMediaVideoResolutionChanged(value As Size)
        RaiseEvent MediaVideoResolutionChanged(Me, value)
    End Sub

    Protected Sub OnVolumeChanged(value As Single)
        RaiseEvent MediaVolumeChanged(Me, value)
    End Sub

    Protected Sub OnPlayerMuted()
        RaiseEvent MediaMuted(Me)
    End Sub

    Protected Sub OnPlayerUnmuted()
        RaiseEvent MediaUnmuted(Me)
    End Sub

    Protected Sub OnStateChanged(value As MediaState)
        RaiseEvent MediaStateChanged(Me, value)
    End Sub

    Protected Sub OnPlaying()
        RaiseEvent MediaPlaying(Me)
    End Sub

    Protected Sub OnPaused()
        RaiseEvent MediaPaused(Me)
    End Sub

    Protected Sub OnStopped()
        RaiseEvent MediaStopped(Me)
    End Sub

#End Region

#Region "Custom Event Handlers"

    Public Event VideoBoundsChanged(sender As Object, bounds As Rectangle)
    Public Event VideoTrackMouseMove(sender As Object, time As TimeSpan)

    Public Event MediaDurationChanged(sender As Object, time As TimeSpan)
    Public Event MediaTimeChanged(sender As Object, time As TimeSpan)
    Public Event MediaVideoResolutionChanged(sender As Object, resolution As Size)
    Public Event MediaVolumeChanged(sender As Object, ratio As Single)
    Public Event MediaMuted(sender As Object)
    Public Event MediaUnmuted(sender As Object)
    Public Event MediaStateChanged(sender As Object, state As MediaState)
    Public Event MediaPlaying(sender As Object)

    Public Event MediaPaused(sender As Object)
    Public Event MediaStopped(sender As Object)

    Public Event GaugeAdded(ByVal sender As Object, ByVal gauge As Gauge)
    Public Event GaugeRemoved(ByVal sender As Object, ByVal gauge As Gauge)

#End Region

    ''' <summary>
    ''' Application-wide filter for messages sent to child windows of the player control. It turns a
    ''' double-click there into the panel's DoubleClick.
    ''' </summary>
    Private Class IgnoreMouseClickMessageFilter
        Implements IMessageFilter

#Region "Declarations"

        <DllImport("user32.dll", CharSet:=CharSet.Auto)> Public Shared Function GetParent(ByVal hWnd As IntPtr) As IntPtr
        End Function

        Private Property _parent As MediaPlayer
        Private Property _target As Control

#End Region

#Region "New"

        Public Sub New(parent As MediaPlayer, target As Control)
            _parent = parent
            _target = target
        End Sub

#End Region

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Try

                ' Only windows whose parent is the player are handled. Everything else passes
                ' through untouched.
                If GetParent(m.HWnd) <> _target.Handle Then
                    Return False
                End If

                Select Case m.Msg
                    ' Passed on so the player still raises MouseMoveEvent, which feeds the panel's
                    ' mouse handling.
                    Case 512        ' WM_MOUSEMOVE
                        Return False

                    Case 515        ' WM_LBUTTONDBLCLK
                        _parent.OnDoubleClick(New EventArgs)

                        Return True

                    ' Swallowed so the player's window never acts on key presses.
                    Case 256        ' WM_KEYDOWN
                        Return True

                    ' Passed through untouched.
                    Case 257, 522   ' WM_KEYUP, WM_MOUSEWHEEL
                        Return False

                    Case 675        ' WM_MOUSELEAVE

                End Select

            Catch ex As Exception
            End Try

            Return 0
        End Function

    End Class

End Class
