' Stand-in for AxWMPLib, the Windows Forms wrapper of the Windows Media Player ActiveX control (not to be had here).
' A plain black control that draws no picture: it keeps the URL, the play state and the position (advancing with
' real time while playing, stopping at the end of the media, whose length comes from ffprobe through
' ReMedia.FFmpegMediaInfo) and raises the player's events with the player's numeric states.

Namespace AxWMPLib

    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer

        Public Sub New(ByVal newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    ''' <summary>
    ''' nButton: 1 left, 2 right, 4 middle; nShiftState: 1 Shift, 2 Ctrl, 4 Alt; fX, fY in pixels.
    ''' </summary>
    Public Class _WMPOCXEvents_MouseMoveEvent
        Public nButton As Short
        Public nShiftState As Short
        Public fX As Integer
        Public fY As Integer

        Public Sub New(ByVal nButton As Short, ByVal nShiftState As Short, ByVal fX As Integer, ByVal fY As Integer)
            Me.nButton = nButton : Me.nShiftState = nShiftState : Me.fX = fX : Me.fY = fY
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize, WMPLib.IWMPControls2, WMPLib.IWMPSettings, WMPLib.IWMPError

        Public Event PlayStateChange(ByVal sender As Object, ByVal e As _WMPOCXEvents_PlayStateChangeEvent)
        Public Event MouseMoveEvent(ByVal sender As Object, ByVal e As _WMPOCXEvents_MouseMoveEvent)
        Public Event ErrorEvent(ByVal sender As Object, ByVal e As EventArgs)

        Private WithEvents _clock As New System.Windows.Forms.Timer With {.Interval = 50}
        Private ReadOnly _since As New Stopwatch
        Private ReadOnly _errors As New List(Of ErrorItem)
        Private _url As String = String.Empty
        Private _state As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsUndefined
        Private _duration As Double         ' seconds
        Private _frameTime As Double = 0.04 ' seconds per frame
        Private _position As Double         ' seconds, at the start of _since while playing

        Public Sub New()
            BackColor = Color.Black
        End Sub

#Region "Properties"

        Public Property OcxState As Object
        Public Property uiMode As String = "full"
        Public Property Ctlenabled As Boolean = True
        Public Property enableContextMenu As Boolean = True
        Public Property stretchToFit As Boolean
        Public Property volume As Integer = 50 Implements WMPLib.IWMPSettings.volume
        Public Property autoStart As Boolean = True Implements WMPLib.IWMPSettings.autoStart

        Public ReadOnly Property versionInfo As String
            Get
                Return "stand-in 1.0"
            End Get
        End Property

        Public ReadOnly Property settings As WMPLib.IWMPSettings
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Ctlcontrols As WMPLib.IWMPControls
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property [Error] As WMPLib.IWMPError
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property playState As WMPLib.WMPPlayState
            Get
                Return _state
            End Get
        End Property

        ''' <summary>
        ''' Setting a URL stops the current media and opens the given one from its start (state Ready),
        ''' the same URL again too, as the player does.
        ''' </summary>
        Public Property URL As String
            Get
                Return _url
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If value = String.Empty AndAlso _url = String.Empty Then Return

                [stop]()
                _url = value
                _duration = 0
                If _url = String.Empty Then Return

                Dim infos As New ReMedia.FFmpegMediaInfo
                If infos.OpenFile(_url) AndAlso infos.Duration.TotalSeconds > 0 Then
                    _duration = infos.Duration.TotalSeconds
                    _frameTime = 1 / infos.FrameRate
                    SetState(WMPLib.WMPPlayState.wmppsReady)
                    If autoStart Then play()
                Else
                    _errors.Add(New ErrorItem("Cannot open the media: " & _url))
                    RaiseEvent ErrorEvent(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property currentPosition As Double Implements WMPLib.IWMPControls.currentPosition
            Get
                Return Math.Min(_position + If(_state = WMPLib.WMPPlayState.wmppsPlaying, _since.Elapsed.TotalSeconds, 0), _duration)
            End Get
            Set(ByVal value As Double)
                _position = Math.Max(0, Math.Min(value, _duration))
                _since.Restart()
            End Set
        End Property

        Private ReadOnly Property errorCount As Integer Implements WMPLib.IWMPError.errorCount
            Get
                Return _errors.Count
            End Get
        End Property

        Private ReadOnly Property Item(ByVal dwIndex As Integer) As WMPLib.IWMPErrorItem Implements WMPLib.IWMPError.Item
            Get
                Return _errors(dwIndex)
            End Get
        End Property

#End Region

#Region "Controls"

        Public Sub play() Implements WMPLib.IWMPControls.play
            If _duration <= 0 OrElse _state = WMPLib.WMPPlayState.wmppsPlaying Then Return
            If _position >= _duration Then _position = 0

            _since.Restart()
            _clock.Start()
            SetState(WMPLib.WMPPlayState.wmppsPlaying)
        End Sub

        Public Sub pause() Implements WMPLib.IWMPControls.pause
            If _state <> WMPLib.WMPPlayState.wmppsPlaying Then Return

            _position = currentPosition
            _clock.Stop()
            SetState(WMPLib.WMPPlayState.wmppsPaused)
        End Sub

        Public Sub [stop]() Implements WMPLib.IWMPControls.stop
            _clock.Stop()
            _position = 0
            SetState(WMPLib.WMPPlayState.wmppsStopped)
        End Sub

        ''' <summary>
        ''' Pauses and moves lStep frames.
        ''' </summary>
        Public Sub [step](ByVal lStep As Integer) Implements WMPLib.IWMPControls2.step
            If _duration <= 0 Then Return
            pause()
            currentPosition = currentPosition + lStep * _frameTime
        End Sub

        Private Sub SetState(ByVal value As WMPLib.WMPPlayState)
            If _state = value Then Return
            _state = value
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(value))
        End Sub

        Private Sub _clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _clock.Tick
            If currentPosition < _duration Then Return

            ' End of the media: the player reports MediaEnded, then Stopped at position 0.
            _clock.Stop()
            _position = 0
            SetState(WMPLib.WMPPlayState.wmppsMediaEnded)
            SetState(WMPLib.WMPPlayState.wmppsStopped)
        End Sub

#End Region

#Region "Mouse"

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)

            Dim button As Short = If((e.Button And MouseButtons.Left) <> 0, 1S, 0S) Or If((e.Button And MouseButtons.Right) <> 0, 2S, 0S) Or If((e.Button And MouseButtons.Middle) <> 0, 4S, 0S)
            Dim shift As Short = If((ModifierKeys And Keys.Shift) <> 0, 1S, 0S) Or If((ModifierKeys And Keys.Control) <> 0, 2S, 0S) Or If((ModifierKeys And Keys.Alt) <> 0, 4S, 0S)
            RaiseEvent MouseMoveEvent(Me, New _WMPOCXEvents_MouseMoveEvent(button, shift, e.X, e.Y))
        End Sub

        ''' <summary>
        ''' The real player's video window hands a double-click to the hosting panel (through its message
        ''' filter); this control has no such window, so it raises the parent's DoubleClick itself.
        ''' </summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)

            If Parent IsNot Nothing Then
                GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Parent, New Object() {e})
            End If
        End Sub

#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _clock.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Class ErrorItem
            Implements WMPLib.IWMPErrorItem

            Private ReadOnly _description As String

            Public Sub New(ByVal description As String)
                _description = description
            End Sub

            Public ReadOnly Property errorDescription As String Implements WMPLib.IWMPErrorItem.errorDescription
                Get
                    Return _description
                End Get
            End Property
        End Class

    End Class

End Namespace
