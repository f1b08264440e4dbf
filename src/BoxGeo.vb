Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' The visible window is derived from GeoScale (zoom, at least 1) and two ratios. Each ratio places
''' the display's east or north edge relative to the base bounds, in display widths or heights.
''' </summary>
Public Class BoxGeo

    'http://msdn.microsoft.com/en-us/library/system.windows.forms.control.paint(v=VS.80).aspx
#Region "Members"

#Region "Constants"

    ''' <summary>
    ''' Zoom is capped at MapBounds.Distance / 500. The floor of 1 wins when that cap falls below 1.
    ''' </summary>
    Private Const SCALE_DISTANCE_MAX As Double = 500
    Private Const MOUSE_WHEEL_SCALE_FACTOR As Integer = 2000
    Private Const KEYBOARD_ARROW_TRANSLATE_VALUE As Integer = 25
    Private Const MAP_BORDER As Integer = 52

#End Region

#Region "Fields"

    Private _mapBounds As Gps.GeoBounds
    Private _geoScale As Double = 1
    Private _geoRatioEast As Double = 0
    Private _geoRatioNorth As Double = 0
    Private _drag As Boolean = False
    Private _mouseGeoLocation As Gps.GeoCoordinate
    Private _displayBounds As Gps.GeoBounds
    Private _orientation As Double = 0

#End Region

#Region "Events"

    Public Shadows Event SizeChanged(ByVal sender As Object, ByVal value As Size)
    Public Event DisplayBoundsChanged(ByVal sender As Object, ByVal value As Gps.GeoBounds)
    Public Event OrientationChanged(ByVal sender As Object, ByVal value As Double)
    Public Event ArrowDown(sender As Object, left As Boolean, right As Boolean, up As Boolean, down As Boolean)

#End Region

#Region "Definitions"

    ''' <summary>
    ''' While an arrow key is held, this timer repeats the pan every 30 ms.
    ''' </summary>
    Private WithEvents TimerArrowKey As New Timer

    Private Declare Auto Function GetKeyState Lib "user32.dll" (ByVal key As Integer) As Short
#End Region

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        TimerArrowKey.Interval = 30
    End Sub

#Region "Proprerties"

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property GeoScale() As Double
        Get
            Return _geoScale
        End Get
        Set(ByVal value As Double)
            If _geoScale = value Then Return
            _geoScale = value
            Me.UpdateDisplayBounds()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property GeoRatioNorth() As Double
        Get
            Return _geoRatioNorth
        End Get
        Set(ByVal value As Double)
            If _geoRatioNorth = value Then Return
            _geoRatioNorth = value
            Me.UpdateDisplayBounds()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property GeoRatioEast() As Double
        Get
            Return _geoRatioEast
        End Get
        Set(ByVal value As Double)
            If _geoRatioEast = value Then Return
            _geoRatioEast = value
            Me.UpdateDisplayBounds()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property DisplayBounds As Gps.GeoBounds
        Get
            Return _displayBounds
        End Get
        Private Set(value As Gps.GeoBounds)
            If _displayBounds = value Then Return
            _displayBounds = value
            RaiseEvent DisplayBoundsChanged(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Orientation() As Double
        Get
            Return _orientation
        End Get
        Set(ByVal value As Double)
            If _orientation = value Then Return
            _orientation = value

            ' Display bounds are recomputed before the event, because base bounds swap width and
            ' height at 90 and 270 degrees. Listeners therefore see the bounds for the new
            ' orientation.
            Me.UpdateDisplayBounds()
            RaiseEvent OrientationChanged(Me, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property MapBounds As Gps.GeoBounds
        Get
            Return _mapBounds
        End Get
        Set(ByVal value As Gps.GeoBounds)
            If _mapBounds = value Then Return
            _mapBounds = value
            Me.UpdateDisplayBounds()
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BaseBounds As Gps.GeoBounds
        Get
            Return GetBaseBounds(Me.MapBounds)
        End Get
    End Property

#End Region

#Region "Events"

    Private Sub BoxMapBase_ArrowDown(sender As Object, left As Boolean, right As Boolean, up As Boolean, down As Boolean) Handles Me.ArrowDown
        ' Keyboard panning is ignored during a left-button drag, so the two do not fight.
        If System.Windows.Forms.Control.MouseButtons = Windows.Forms.MouseButtons.Left Then Return
        Dim translate As New Point(0, 0)
        If left Then translate.X += KEYBOARD_ARROW_TRANSLATE_VALUE
        If right Then translate.X -= KEYBOARD_ARROW_TRANSLATE_VALUE
        If up Then translate.Y += KEYBOARD_ARROW_TRANSLATE_VALUE
        If down Then translate.Y -= KEYBOARD_ARROW_TRANSLATE_VALUE

        Dim gr As New GeoGraphics(Me.Size, Me.DisplayBounds, Me.Orientation)
        ' The coordinate difference between pixel origin and the translate point turns the
        ' 25-pixel step into a geographic offset under the current orientation.
        Dim _geoLocation As Gps.GeoCoordinate = gr.GetCoordinateFromPoint(Point.Empty)
        Dim geoTranslation As Gps.GeoCoordinate = gr.GetCoordinateFromPoint(translate)
        Dim geoTranslate As Gps.GeoCoordinate = New Gps.GeoCoordinate(_geoLocation.Longitude - geoTranslation.Longitude, _geoLocation.Latitude - geoTranslation.Latitude)

        Dim _displayB As New Gps.GeoBounds
        _displayB.East = Me.DisplayBounds.East + geoTranslate.Longitude
        _displayB.West = Me.DisplayBounds.West + geoTranslate.Longitude
        _displayB.North = Me.DisplayBounds.North + geoTranslate.Latitude
        _displayB.South = Me.DisplayBounds.South + geoTranslate.Latitude
        Dim _base As Gps.GeoBounds = Me.GetBaseBounds(Me.MapBounds)

        ' Only the ratios are set here. UpdateDisplayBounds clamps them, so panning stops at the
        ' map edges.
        Me._geoRatioEast = (_displayB.East - _base.East) / (_displayB.East - _displayB.West)
        Me._geoRatioNorth = (_displayB.North - _base.North) / (_displayB.North - _displayB.South)

        Me.UpdateDisplayBounds()
    End Sub

    Private Sub BoxMapBase_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _drag = True
            Dim gr As New GeoGraphics(Me.Size, Me.DisplayBounds, Me.Orientation)
            ' Stores the coordinate under the cursor at press time. Each move then shifts the view
            ' so that coordinate stays under the cursor.
            Me._mouseGeoLocation = gr.GetCoordinateFromPoint(e.Location)

        End If
    End Sub

    Private Sub BoxMapBase_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        _drag = False
    End Sub

    Private Sub BoxMapBase_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove

        If _drag = True Then

            Dim gr As New GeoGraphics(Me.Size, Me.DisplayBounds, Me.Orientation)
            Dim _geoLocation As Gps.GeoCoordinate = Me._mouseGeoLocation
            Dim _geoTranslation As Gps.GeoCoordinate = gr.GetCoordinateFromPoint(e.Location)
            Dim geoTranslate As Gps.GeoCoordinate = New Gps.GeoCoordinate(_geoLocation.Longitude - _geoTranslation.Longitude, _geoLocation.Latitude - _geoTranslation.Latitude)

            Dim _displayB As New Gps.GeoBounds
            _displayB.East = Me.DisplayBounds.East + geoTranslate.Longitude
            _displayB.West = Me.DisplayBounds.West + geoTranslate.Longitude
            _displayB.North = Me.DisplayBounds.North + geoTranslate.Latitude
            _displayB.South = Me.DisplayBounds.South + geoTranslate.Latitude
            Dim _base As Gps.GeoBounds = Me.GetBaseBounds(Me.MapBounds)

            Me._geoRatioEast = (_displayB.East - _base.East) / (_displayB.East - _displayB.West)
            Me._geoRatioNorth = (_displayB.North - _base.North) / (_displayB.North - _displayB.South)

            Me.UpdateDisplayBounds()
        End If
    End Sub

    Private Sub BoxMapBase_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        Dim gr As New GeoGraphics(Me.Size, Me.DisplayBounds, Me.Orientation)
        Dim _geoLocation As Gps.GeoCoordinate = gr.GetCoordinateFromPoint(e.Location)

        If Me.DisplayBounds.Contains(_geoLocation) = False Then Return

        ' A wheel notch of 120 changes the scale by 120/2000 = 6%, and a negative delta zooms out.
        ' The clamp mirrors UpdateDisplayBounds.
        Me._geoScale += Me._geoScale * e.Delta / MOUSE_WHEEL_SCALE_FACTOR
        Me._geoScale = Math.Max(Math.Min(Me._geoScale, Me.MapBounds.Distance / SCALE_DISTANCE_MAX), 1)

        ' The cursor's fractional position from the east and north edges. The ratios are rebuilt
        ' so the cursor's coordinate keeps that fraction after zooming, which zooms around the
        ' cursor.
        Dim _pctX As Double = (Me.DisplayBounds.East - _geoLocation.Longitude) / (Me.DisplayBounds.East - Me.DisplayBounds.West)
        Dim _pctY As Double = (Me.DisplayBounds.North - _geoLocation.Latitude) / (Me.DisplayBounds.North - Me.DisplayBounds.South)
        Dim _baseB As Gps.GeoBounds = Me.GetBaseBounds(Me.MapBounds)
        Dim _baseW As Double = (_baseB.East - _baseB.West) / Me._geoScale
        Dim _baseH As Double = (_baseB.North - _baseB.South) / Me._geoScale

        Me._geoRatioEast = (_geoLocation.Longitude - _baseB.East) / _baseW + _pctX
        Me._geoRatioNorth = (_geoLocation.Latitude - _baseB.North) / _baseH + _pctY

        Me.UpdateDisplayBounds()
    End Sub

    Private Sub BoxMapBase_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
        ' A zero width or height would divide by zero in GetBaseBounds.
        If Me.Width = 0 Or Me.Height = 0 Then Return
        Me.UpdateDisplayBounds()
        RaiseEvent SizeChanged(Me, Me.Size)
    End Sub

#End Region

    ''' <summary>
    ''' Widens the map bounds so each side gets a MAP_BORDER margin in pixels. For example, width
    ''' 464 and span 1.0 give 1.0 × 464 / 360 ≈ 1.289. It then pads the axis that is short for the
    ''' control's aspect ratio, and the other margin clamps to 0. A side of 104 px or less gives a
    ''' zero or negative divisor.
    ''' </summary>
    Protected Overridable Function GetBaseBounds(ByVal mapBounds As Gps.GeoBounds) As Gps.GeoBounds
        ' At 90 and 270 degrees the map is drawn rotated, so the control's width and height swap.
        Dim areaSize As Size = If((Me.Orientation = 90.0 Or Me.Orientation = 270.0), New Size(Me.Height, Me.Width), New Size(Me.Width, Me.Height))
        Dim scaleFactor As Double = (mapBounds.East - mapBounds.West) * areaSize.Width / (areaSize.Width - MAP_BORDER * 2)
        Dim mapSize As Gps.GeoBounds
        mapSize.East = (mapBounds.East + mapBounds.West + scaleFactor) / 2.0
        mapSize.West = (mapBounds.East + mapBounds.West - scaleFactor) / 2.0
        Dim scaleFactorY As Double = (mapBounds.North - mapBounds.South) * areaSize.Height / (areaSize.Height - MAP_BORDER * 2)
        mapSize.North = (mapBounds.North + mapBounds.South + scaleFactorY) / 2.0
        mapSize.South = (mapBounds.North + mapBounds.South - scaleFactorY) / 2.0
        Dim marginNorthSouth As Double = Math.Max(0.0, (Gps.GetDistance(New Gps.GeoCoordinate(mapSize.East, mapSize.North), New Gps.GeoCoordinate(mapSize.West, mapSize.North)) * areaSize.Height / areaSize.Width) - Gps.GetDistance(New Gps.GeoCoordinate(mapSize.East, mapSize.North), New Gps.GeoCoordinate(mapSize.East, mapSize.South)))
        Dim marginWestEast As Double = Math.Max(0.0, (Gps.GetDistance(New Gps.GeoCoordinate(mapSize.East, mapSize.North), New Gps.GeoCoordinate(mapSize.East, mapSize.South)) * areaSize.Width / areaSize.Height) - Gps.GetDistance(New Gps.GeoCoordinate(mapSize.East, mapSize.North), New Gps.GeoCoordinate(mapSize.West, mapSize.North)))
        Return mapSize.Inflate(marginNorthSouth / 2.0, marginWestEast / 2.0)
    End Function

    Private Sub UpdateDisplayBounds()

        ' Validate bounds
        If _mapBounds.Valid = False Then Return
        Me._geoScale = Math.Max(Math.Min(Me._geoScale, Me.MapBounds.Distance / SCALE_DISTANCE_MAX), 1)
        ' Ratios stay in [1 - scale, 0], so the display stays inside the base bounds. For example,
        ' at scale 4 the east edge ranges from base east down to base east minus 3/4 of the base
        ' width.
        Me._geoRatioEast = Math.Max(Math.Min(Me._geoRatioEast, 0), 1 - Me._geoScale)
        Me._geoRatioNorth = Math.Max(Math.Min(Me._geoRatioNorth, 0), 1 - Me._geoScale)

        Dim mapBase As Gps.GeoBounds = Me.GetBaseBounds(Me.MapBounds)

        Dim geoWidth As Double = (mapBase.East - mapBase.West) / Me._geoScale
        Dim geoHeight As Double = (mapBase.North - mapBase.South) / Me._geoScale

        Dim newBounds As Gps.GeoBounds
        newBounds.East = mapBase.East + _geoRatioEast * geoWidth
        newBounds.West = newBounds.East - geoWidth
        newBounds.North = mapBase.North + _geoRatioNorth * geoHeight
        newBounds.South = newBounds.North - geoHeight

        Me.DisplayBounds = newBounds

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Arrow keys are consumed here so they never move focus. While the timer runs, key repeats
        ' are ignored and the timer drives the pan.
        If (keyData = Keys.Left Or keyData = Keys.Right Or keyData = Keys.Up Or keyData = Keys.Down) Then
            If Not Me.TimerArrowKey.Enabled Then OnArrowKey(keyData)
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub OnArrowKey(ByVal keyData As System.Windows.Forms.Keys)
        ' The high bit of GetKeyState marks a held key. The keyData term counts the key that
        ' triggered the call.
        Dim left As Boolean = (GetKeyState(Keys.Left) And &H8000) <> 0 Or keyData = Keys.Left
        Dim right As Boolean = (GetKeyState(Keys.Right) And &H8000) <> 0 Or keyData = Keys.Right
        Dim up As Boolean = (GetKeyState(Keys.Up) And &H8000) <> 0 Or keyData = Keys.Up
        Dim down As Boolean = (GetKeyState(Keys.Down) And &H8000) <> 0 Or keyData = Keys.Down

        If up Or down Or left Or right Then
            ' Opposite arrows held together cancel each other.
            RaiseEvent ArrowDown(Me, left And (right = False), right And (left = False), up And (down = False), down And (up = False))
            TimerArrowKey.Start()
        Else
            TimerArrowKey.Stop()
        End If

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles TimerArrowKey.Tick
        OnArrowKey(Keys.None)
    End Sub
End Class
