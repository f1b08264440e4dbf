' Shows a translucent control bar over the bottom edge of an owner control, with play/pause, stop,
' mute, a volume slider and a seek slider. When the owner's exact type is MediaPlayer, the
' constructor subscribes to its media events: those handlers update the labels, sliders, icons and
' tooltips, while the button and slider handlers send commands back to the player. A
' cursor-polling timer shows the bar when the mouse is in a 10-pixel strip at the owner's bottom,
' and fades it when the mouse is higher in the owner or the owner loses focus. The opacity timer
' lowers the opacity step by step and then hides the bar. A visibility timer started by
' Show(duration) stops the polling from changing the bar until it ticks, and moving or resizing
' the owner hides the bar at once.
Option Compare Text

Imports System.Runtime.InteropServices

Public Class MediaPlayerBar

#Region "Variables"
    ' Declare the API-Function GetDesktopWindow()
    Private Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As IntPtr
    ''' <summary>
    ''' Show restores this opacity, and TimerOpacity takes 0.15 off it per tick, so a fade from 0.85
    ''' lasts about six ticks before the bar hides.
    ''' </summary>
    Const PANEL_OPACITY As Double = 0.85 '85%

#End Region

#Region "Properties"

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the owner's LostFocus, SizeChanged and
    ''' Move.
    ''' </summary>
    Private WithEvents _owner As Control
    Private WithEvents ParentForm As System.Windows.Forms.Form

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised with the seek slider's TrackMouseMove value unchanged, so code that holds the bar can
    ''' follow the cursor over the seek track.
    ''' </summary>
    Public Event VideoTrackMouseMove As TrackMouseMoveHandler


    ''' <summary>
    ''' True while the left button is held on the seek slider, so Player_MediaTimeChanged does not
    ''' move the thumb under the user's drag. It is cleared on mouse-up and on stop.
    ''' </summary>
    Private mIsScrolling As Boolean


#End Region

#Region "Constructors"

    ''' <summary>
    ''' The type test is exact, so an owner of any other type, a MediaPlayer subclass included, gets
    ''' no event wiring, and every button and slider handler then does nothing.
    ''' </summary>
    Public Sub New(ByVal owner As Control)
        MyBase.New()

        Me.InitializeComponent()

        ' assign owner
        _owner = owner

        Me.ToolTip1.SetToolTip(Me.PlayButton, ResourceManager.GetText("video", "start_playing_tip"))
        Me.ToolTip1.SetToolTip(Me.StopButton, ResourceManager.GetText("video", "stop_playing_tip"))
        Me.ToolTip1.SetToolTip(Me.IconMute, ResourceManager.GetText("video", "disable_audio_tip"))


        ' link new owner
        If _owner.GetType Is GetType(MediaPlayer) Then
            Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)

            ' The player's volume fraction is scaled to the slider range: with Maximum 100 and
            ' Volume 0.5 the thumb starts at 50.
            Me.SliderBarAudio.Value = Me.SliderBarAudio.Maximum * _player.Volume

            AddHandler _player.MediaDurationChanged, AddressOf Player_MediaDurationChanged
            AddHandler _player.MediaTimeChanged, AddressOf Player_MediaTimeChanged
            AddHandler _player.MediaPlaying, AddressOf Player_MediaPlaying
            AddHandler _player.MediaPaused, AddressOf Player_MediaPaused
            AddHandler _player.MediaStopped, AddressOf Player_MediaStopped
            AddHandler _player.MediaVolumeChanged, AddressOf Player_MediaVolumeChanged
            AddHandler _player.MediaMuted, AddressOf Player_MediaMuted
            AddHandler _player.MediaUnmuted, AddressOf Player_MediaUnmuted
        End If

    End Sub

#End Region

#Region "Player Bar Events"
    ''' <summary>
    ''' Turning the bar off also stops the cursor polling, so a disabled bar cannot come back when
    ''' the mouse hovers over the bottom strip.
    ''' </summary>
    Private Sub MediaPlayerBar_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        Me.TimerCursorLocation.Enabled = Me.Enabled

        If Not Me.Enabled Then
            Me.Hide()
        End If
    End Sub

    Private Sub MediaPlayerBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Show places the bar in screen coordinates, so any move of the window that holds the
        ' owner hides the bar rather than leaving it behind.
        AddHandler Me._owner.FindForm.Move, AddressOf OwnerForm_Move
    End Sub

    Private Sub OwnerForm_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Hide()
    End Sub
#End Region

#Region "Buttons"

    Private Sub PlayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayButton.Click
        If _owner.GetType Is GetType(MediaPlayer) Then
            Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)

            ' Playing and Paused both toggle pause and Stopped starts playback. Any other state
            ' does nothing.
            Select Case _player.MediaState
                Case MediaState.Playing
                    _player.TogglePause()

                Case MediaState.Paused
                    _player.TogglePause()

                Case MediaState.Stopped
                    _player.Play()
            End Select
        End If

    End Sub

    Private Sub StopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopButton.Click
        If _owner.GetType Is GetType(MediaPlayer) Then
            Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)
            _player.Stop()
        End If
    End Sub

    Private Sub IconMute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconMute.Click
        If _owner.GetType Is GetType(MediaPlayer) Then
            Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)
            _player.ToggleMute()
        End If
    End Sub

#End Region

#Region "Slider Bar"

    Private Sub SliderBarAudio_ValueChanged(ByVal sender As Object, ByVal value As Decimal) Handles SliderBarAudio.ValueChanged
        If _owner.GetType Is GetType(MediaPlayer) Then
            Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)
            ' The slider position becomes a volume fraction: 75 out of a Maximum of 100 gives
            ' 0.75.
            _player.Volume = Convert.ToSingle(value / SliderBarAudio.Maximum)
        End If
    End Sub

    Private Sub SliderBarAudio_TrackMouseMove(ByVal sender As Object, ByVal value As Single) Handles SliderBarAudio.TrackMouseMove
        ' Fix truncates, so a track value of 0.426 gives 42.6, which shows as "42%".
        Me.SliderBarAudio.ToolTipText = CInt(Fix(value * 100)).ToString() & "%"
    End Sub

    Private Sub VideoSliderBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SliderBarVideo.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Me.mIsScrolling = True
        End If
    End Sub

    Private Sub VideoSliderBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SliderBarVideo.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If _owner.GetType Is GetType(MediaPlayer) Then
                Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)
                ' Seeking happens only on release. The slider value is read as milliseconds
                ' because Player_MediaDurationChanged set Maximum in milliseconds.
                _player.MediaTime = TimeSpan.FromMilliseconds(Me.SliderBarVideo.Value)
            End If
            mIsScrolling = False
        End If
    End Sub

    Private Sub SliderBarVideo_TrackMouseMove(ByVal sender As Object, ByVal value As Single) Handles SliderBarVideo.TrackMouseMove
        RaiseEvent VideoTrackMouseMove(sender, value)
    End Sub

#End Region

#Region "Player Events"

    ''' <summary>
    ''' Hides the bar when focus leaves the owner.
    ''' </summary>
    Private Sub Player_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _owner.LostFocus
        ' Under Mono, showing the bar gives it the focus: that does not hide it.
        If Not Me.ContainsFocus Then Me.Hide()
    End Sub

    ''' <summary>
    ''' The bar's width and location are set only in Show, so after a resize it would no longer fit
    ''' and is hidden instead.
    ''' </summary>
    Private Sub Player_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _owner.SizeChanged
        Me.Hide()
    End Sub

    Private Sub Player_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles _owner.Move
        Me.Hide()
    End Sub

#End Region

#Region "Media Player Events"

    Private Sub Player_MediaDurationChanged(ByVal sender As Object, ByVal value As System.TimeSpan)
        ' The slider range is in milliseconds, so its Value tracks the media time directly: a 1:30
        ' duration gives a Maximum of 90000.
        Me.SliderBarVideo.Maximum = value.TotalMilliseconds
        ' The TimeSpan ticks become a DateTime whose time of day is printed, so 90 seconds shows
        ' as "00:01:30". HH is the hour of the day, so durations of 24 hours or more wrap.
        Me.DurationLabel.Text = New DateTime(value.Ticks).ToString("HH:mm:ss")
    End Sub


    Private Sub Player_MediaTimeChanged(ByVal sender As Object, ByVal time As System.TimeSpan)
        Me.CurrentLabel.Text = New DateTime(time.Ticks).ToString("HH:mm:ss")

        ' The time label always updates, but the thumb follows playback only when no drag is in
        ' progress.
        If Not mIsScrolling Then
            If _owner.GetType Is GetType(MediaPlayer) Then
                Dim _player As MediaPlayer = DirectCast(_owner, MediaPlayer)
                Me.SliderBarVideo.Value = time.TotalMilliseconds
            End If
        End If
    End Sub

    Private Sub Player_MediaPlaying(ByVal sender As Object)
        ' The seek slider is enabled only once playback starts. Player_MediaStopped disables it
        ' again.
        Me.SliderBarVideo.Enabled = True
        Me.PlayButton.BackgroundImage = My.Resources.PlayerPause
        Me.ToolTip1.SetToolTip(Me.PlayButton, ResourceManager.GetText("video", "suspend_playing_tip"))
    End Sub

    Private Sub Player_MediaPaused(ByVal sender As Object)
        Me.PlayButton.BackgroundImage = My.Resources.PlayerPlay
        Me.ToolTip1.SetToolTip(Me.PlayButton, ResourceManager.GetText("video", "resume_playing_tip"))
    End Sub

    Private Sub Player_MediaStopped(ByVal sender As Object)
        ' Clearing the flag here means a drag cut off by a stop does not keep blocking later thumb
        ' updates.
        mIsScrolling = False

        Me.CurrentLabel.Text = New DateTime(0).ToString("HH:mm:ss")

        Me.SliderBarVideo.Value = 0
        Me.SliderBarVideo.Enabled = False

        Me.PlayButton.BackgroundImage = My.Resources.PlayerPlay
        Me.ToolTip1.SetToolTip(Me.PlayButton, ResourceManager.GetText("video", "start_playing_tip"))
    End Sub

    Private Sub Player_MediaVolumeChanged(ByVal sender As Object, ByVal value As Single)
        ' Keeps the volume slider in step when the volume is changed from outside the bar, with
        ' the same scaling as the constructor.
        Me.SliderBarAudio.Value = Me.SliderBarAudio.Maximum * value
    End Sub

    Private Sub Player_MediaMuted(ByVal sender As Object)
        Me.IconMute.BackgroundImage = My.Resources.NoSound
        Me.ToolTip1.SetToolTip(Me.IconMute, ResourceManager.GetText("video", "enable_audio_tip"))
    End Sub



    Private Sub Player_MediaUnmuted(ByVal sender As Object)
        Me.IconMute.BackgroundImage = My.Resources.Sound
        Me.ToolTip1.SetToolTip(Me.IconMute, ResourceManager.GetText("video", "disable_audio_tip"))
    End Sub

#End Region

#Region "Timers"

    Private Sub TimerCursorLocation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCursorLocation.Tick

        ' Any exception raised during a tick is discarded, so the polling timer keeps running.
        Try
            If _owner Is Nothing Then
                Exit Sub
            End If

            ' Si il y a un timer de visibilité actif, ne pas toucher aux éléments.
            If Me.TimerPanelVisibility.Enabled Then
                Exit Sub
            End If

            ' Si cet objet ne contrôle pas la fenêtre active, disparaître
            If Not Me._owner.Focused Then
                ' Losing focus counts as leaving: the bar fades even if the cursor is still over
                ' it.
                Me.FadeOut()
                Exit Sub
            End If


            Dim playerRect As System.Drawing.Rectangle = Me.RectangleToScreen(Me.ClientRectangle)

            'Rectangle interieur pour éviter effet bredouillage de barre
            Dim ownerRect As System.Drawing.Rectangle = _owner.RectangleToScreen(_owner.ClientRectangle)
            ' The owner's client area minus a band the height of the bar at the bottom. A cursor
            ' in this area fades the bar.
            Dim ownerInnerRect As New System.Drawing.Rectangle(ownerRect.Left, ownerRect.Top, ownerRect.Width, ownerRect.Height - Me.Height)
            ' The hot strip is the bottom 10 pixels of the owner. For a 480-pixel-high client area
            ' at screen Y 100 with a 40-pixel bar, the strip is Y 570 to 579 and the fade area
            ' ends at Y 539. A cursor between them matches neither test and leaves the bar as it
            ' is, which keeps it from flickering.
            Dim ownerInnerHotRect As New System.Drawing.Rectangle(ownerRect.Left, ownerRect.Bottom - 10, ownerRect.Width, 10)


            If ownerInnerHotRect.Contains(System.Windows.Forms.Control.MousePosition) Then
                'Sauf si un bouton souris (autre que "aucun") est pressé
                If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
                    ' A button held down, for example while dragging elsewhere, keeps the bar from
                    ' appearing.
                    Me.Show()
                End If
            ElseIf ownerInnerRect.Contains(System.Windows.Forms.Cursor.Position) Then
                Me.FadeOut()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TimerPanelVisibility_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPanelVisibility.Tick
        ' This timer only marks a period: its first tick turns it off, which lets the polling
        ' timer act again.
        Me.TimerPanelVisibility.Enabled = False
    End Sub

    Private Sub TimerOpacity_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerOpacity.Tick
        ' Form opacity stops at zero, so the tick after the last step sees zero, stops the timer
        ' and hides the bar.
        If (Me.Opacity > 0) Then
            Me.Opacity -= 0.15
        Else
            Me.TimerOpacity.Enabled = False
            ' Hidden too, where the opacity is not drawn (no compositing under X11).
            Me.Hide()
        End If
    End Sub

#End Region

#Region "Methods"


    ''' <summary>
    ''' duration is the timer interval in milliseconds. Turning the timer off and on again restarts
    ''' the countdown, and until it ticks the polling leaves the bar visible.
    ''' </summary>
    Public Overloads Sub Show(ByVal duration As Integer)
        'Annule tout FadeOut en cours
        Me.TimerPanelVisibility.Interval = duration
        Me.TimerPanelVisibility.Enabled = False
        Me.TimerPanelVisibility.Enabled = True

        Me.Show()

    End Sub


    ''' <summary>
    ''' Resetting the opacity and stopping TimerOpacity cancels a fade in progress. The bar is shown
    ''' with the owner as its owner window only if it is not already visible.
    ''' </summary>
    Public Overloads Sub Show()
        'Annule tout FadeOut en cours
        Me.Opacity = PANEL_OPACITY
        Me.TimerOpacity.Enabled = False
        If Not Me.Visible Then
            Dim ownerFocused As Boolean = _owner.Focused
            MyBase.Show(_owner)
            ' Under Mono, showing a form focuses it: the focus goes back to the player.
            If ownerFocused And Not _owner.Focused Then _owner.Focus()
        End If
        ' Size and place are worked out again on every call: the bar is as wide as the owner and
        ' sits on its bottom edge, so an owner bottom of 580 and a bar height of 40 put the bar's
        ' top at 540.
        Dim ownerRect As System.Drawing.Rectangle = _owner.RectangleToScreen(_owner.ClientRectangle)
        Me.Width = ownerRect.Width
        Me.Location = New System.Drawing.Point(ownerRect.Left, ownerRect.Bottom - Me.Height)
        Me.BringToFront()
    End Sub


    ''' <summary>
    ''' Ends any visibility hold first. The fade starts only if it is not already running, so the
    ''' polling timer calling this on every tick does not restart it.
    ''' </summary>
    Public Sub FadeOut()
        If Me.TimerPanelVisibility.Enabled Then
            Me.TimerPanelVisibility.Enabled = False
        End If
        If Me.Opacity > 0 And Not Me.TimerOpacity.Enabled Then
            Me.TimerOpacity.Enabled = True
            Me.ToolTip1.Hide(Me.SliderBarVideo)
        End If
    End Sub


    ''' <summary>
    ''' Hides at once with no fade and ends any visibility hold. The opacity left here is restored
    ''' by the next Show.
    ''' </summary>
    Public Overloads Sub Hide()
        If Me.TimerPanelVisibility.Enabled Then
            Me.TimerPanelVisibility.Enabled = False
        End If
        MyBase.Hide()
        Me.ToolTip1.Hide(Me.SliderBarVideo)
    End Sub
#End Region

    ' Override the CreateParams property and after calling the 
    ' inherited property, set the Parent property in the CreateParams
    ' structure.
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Const WS_CHILD As Int32 = &H40000000
            Const WS_CLIPSIBLINGS As Int32 = &H4000000

            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams

            ' The whole style is replaced, so the bar gets no caption or border styles from the
            ' base form.
            ' Without a desktop window handle (under Mono), a child of no window would be parked
            ' hidden: the bar stays top-level.
            cp.Style = If(GetDesktopWindow() = IntPtr.Zero, 0, WS_CHILD) Or WS_CLIPSIBLINGS
            ' The layered style is what lets the Opacity setting take effect. Every other extended
            ' style is cleared.
            cp.ExStyle = cp.ExStyle And (&H80000) 'ne conserve que le style extension layered.
            ' The bar's parent window is the desktop, and its position is set in screen
            ' coordinates by Show.
            cp.Parent = GetDesktopWindow()

            Return cp
        End Get
    End Property

End Class
