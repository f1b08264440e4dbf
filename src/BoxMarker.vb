' Shows a GpsMarker as a flag control on a parent BoxMap, keeps the flag on the marker's
' geographic coordinate, and lets the user drag it to a new coordinate. Setting Marker pushes the
' marker's type, which picks the flag bitmap, and its coordinate, which runs UpdatePosition.
' UpdatePosition clamps the coordinate so the flag fits inside the map, then converts it to pixels
' through GeoGraphics using the map's display bounds and orientation. The map is captured when the
' parent changes, and its bounds and orientation events move the flag again. Painting layers hover
' and focus images under the flag and its number.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Gps

Public Class BoxMarker

    ' **************************************************************************
    ' Constants
    ' **************************************************************************
    Private Const OFFSET_CENTER_X = 52 ' pixel
    Private Const OFFSET_CENTER_Y = 237 ' pixel

    ' **************************************************************************
    ' Properties
    Private WithEvents _boxMap As BoxMap
    ''' <summary>
    ''' Every public property except Image reads and writes through this marker, so the control and
    ''' the marker it was given share the same object.
    ''' </summary>
    Private _marker As New GpsMarker
    Private _image As Image
    ''' <summary>
    ''' Drawn beneath the flag while the pointer is over the control; Nothing otherwise.
    ''' </summary>
    Private _mouseImage As Image = Nothing
    ''' <summary>
    ''' Drawn beneath the flag while the control has focus; Nothing otherwise.
    ''' </summary>
    Private _focusImage As Image = Nothing
    ''' <summary>
    ''' True between a left-button press and its release; while it is set, mouse moves drag the
    ''' marker.
    ''' </summary>
    Private _drag As Boolean = False
    ''' <summary>
    ''' Pointer location inside the control at the left-button press, used as the grab offset during
    ''' a drag.
    ''' </summary>
    Private _mousePoint As Point
    Private _mouseGeoLocation As GeoCoordinate

    ' **************************************************************************
    ' Constructors
    Public Sub New()
        InitializeComponent()
        ' Makes the flag reachable by Tab, so it can gain focus and show the focus highlight.
        TabStop = True
    End Sub

    ''' <summary>
    ''' Adopts an existing marker; the Marker setter then loads the flag image and places the
    ''' control.
    ''' </summary>
    Public Sub New(ByVal Marker As GpsMarker)
        Me.New()
        Me.Marker = Marker
    End Sub

    ''' <summary>
    ''' Builds a new GpsMarker from the given parts and adopts it as above.
    ''' </summary>
    Public Sub New(ByVal Type As GpsMarkerType, ByVal Number As Integer, ByVal Coordinate As GeoCoordinate)
        Me.New(New GpsMarker(Type, Number, Coordinate))
    End Sub

    ''' <summary>
    ''' Together with the empty OnPaintBackground, the transparent extended style lets the map show
    ''' through wherever the flag image draws nothing.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H20 ' WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

    ' **************************************************************************
    ' Properties
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Marker() As GpsMarker
        Get
            Return _marker
        End Get
        Set(ByVal value As GpsMarker)
            _marker = value

            ' Type is applied before Coordinate because positioning scales the anchor offset by
            ' BackgroundImage's size, so the flag image must already be set.
            Me.Type = _marker.Type
            Me.Coordinate = _marker.Coordinate
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(ByVal value As Image)
            _image = value
            ' The flag is also the background image, whose size Position and UpdatePosition use to
            ' scale the anchor offsets.
            Me.BackgroundImage = _image
        End Set
    End Property

    ''' <summary>
    ''' Shadows the control's Name, so access through BoxMarker stores the marker's name instead of
    ''' the control name.
    ''' </summary>
    Public Shadows Property Name() As String
        Get
            Return _marker.Name
        End Get
        Set(ByVal value As String)
            _marker.Name = value
        End Set
    End Property

    Public Property Type() As GpsMarkerType
        Get
            Return _marker.Type
        End Get
        Set(ByVal value As GpsMarkerType)
            ' Each recognised type gets its own copy of a flag resource; any other type clears the
            ' image.
            _marker.Type = value
            ' update flag image
            If value = GpsMarkerType.TypeStart Then
                Image = New Bitmap(My.Resources.FlagRightGreen)
            ElseIf value = GpsMarkerType.TypeStop Then
                Image = New Bitmap(My.Resources.FlagRightRed)
            ElseIf value = GpsMarkerType.TypeTime Then
                Image = New Bitmap(My.Resources.FlagRightYellow)
            ElseIf value = GpsMarkerType.TypeSpeed Then
                Image = New Bitmap(My.Resources.FlagRightBlue)
            ElseIf value = GpsMarkerType.TypeSpeedMinStart Then
                Image = New Bitmap(My.Resources.FlagRightGreenMin)
            ElseIf value = GpsMarkerType.TypeSpeedMinStop Then
                Image = New Bitmap(My.Resources.FlagRightRedMin)
            ElseIf value = GpsMarkerType.TypeSpeedMaxStart Then
                Image = New Bitmap(My.Resources.FlagRightGreenMax)
            ElseIf value = GpsMarkerType.TypeSpeedMaxStop Then
                Image = New Bitmap(My.Resources.FlagRightRedMax)
            Else
                Image = Nothing
            End If

        End Set
    End Property

    Public Property Number() As Integer
        Get
            Return _marker.Number
        End Get
        Set(ByVal value As Integer)
            _marker.Number = value
            ' Repaint, because OnPaint draws the number on the flag.
            Refresh()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Coordinate() As GeoCoordinate
        Get
            Return _marker.Coordinate
        End Get
        Set(ByVal value As GeoCoordinate)
            _marker.Coordinate = value
            ' Moves the control immediately; with no BoxMap parent the coordinate is stored but
            ' the control stays where it is.
            UpdatePosition()
        End Set
    End Property

    ''' <summary>
    ''' Pixel point in the parent's client area where the anchor lies: Location plus the anchor
    ''' offset, scaled by control size over image size. Example: a 40-pixel-wide control showing an
    ''' 80-pixel-wide image gives an X offset of 40 * 52 / 80 = 26.
    ''' </summary>
    Private Property Position() As PointF
        Get
            Dim topLeft As New PointF()

            ' top left relative pixel
            topLeft.X = (Size.Width * OFFSET_CENTER_X) / BackgroundImage.Width
            topLeft.Y = (Size.Height * OFFSET_CENTER_Y) / BackgroundImage.Height

            ' absolute pixel
            Return New PointF(Location.X + topLeft.X, Location.Y + topLeft.Y)
        End Get
        Set(ByVal value As PointF)
            Dim topLeft As New PointF()

            ' top left relative pixel
            topLeft.X = (Size.Width * OFFSET_CENTER_X) / BackgroundImage.Width
            topLeft.Y = (Size.Height * OFFSET_CENTER_Y) / BackgroundImage.Height

            ' Subtracting the scaled offset puts the anchor on value; the Point conversion rounds
            ' the result to whole pixels.
            Location = New Point(value.X - topLeft.X, value.Y - topLeft.Y)
        End Set
    End Property

    ' **************************************************************************
    ' Events Management
    Private Sub BoxMarker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Raises the flag above the other children of its parent so it draws over them.
        BringToFront()
    End Sub

    Private Sub BoxMarker_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ' A parent that is not a BoxMap makes the cast throw, and the marker then has no map, so
        ' positioning and dragging do nothing. Assigning the WithEvents field also moves the
        ' bounds and orientation handlers to the new map.
        Try
            ' no update => throw Exception
            _boxMap = CType(Parent, BoxMap)
        Catch ex As Exception
            _boxMap = Nothing
        End Try

        UpdatePosition()
        BringToFront()
    End Sub

    Private Sub BoxMarker_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Any click raises the flag, but only the left button starts a drag.
        BringToFront()
        If e.Button = MouseButtons.Left Then
            _drag = True
            _mousePoint = e.Location
        End If
    End Sub

    Private Sub BoxMarker_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Left Then
            _drag = False
        End If
    End Sub

    Private Sub BoxMarker_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If _drag Then
            ' New anchor point = current anchor + pointer movement since the press. Example:
            ' grabbed at (10, 20) with the pointer now at (15, 20), the anchor moves 5 pixels
            ' right. Once the control follows, the pointer is back at (10, 20) inside it, so the
            ' grab offset stays constant.
            Dim newPosition As PointF = New PointF(Position.X + e.Location.X - _mousePoint.X,
                                                   Position.Y + e.Location.Y - _mousePoint.Y)

            ' no parent => no update
            If _boxMap Is Nothing Then Exit Sub

            ' set new coordinate
            Dim g As New GeoGraphics(_boxMap.Size, _boxMap.DisplayBounds, _boxMap.Orientation)
            ' The pixel is turned into a coordinate with the display bounds; setting Coordinate
            ' then clamps it and moves the control.
            Coordinate = g.GetCoordinateFromPoint(newPosition)
        End If
    End Sub

    Private Sub BoxMarker_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Hover highlight; MouseLeave removes it again.
        _mouseImage = My.Resources.FlagMouse
        Refresh()
    End Sub

    Private Sub BoxMarker_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        _mouseImage?.Dispose()
        _mouseImage = Nothing
        Refresh()
    End Sub

    Private Sub BoxMarker_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' The focus highlight gets its own copy of the resource; LostFocus clears it.
        _focusImage = New Bitmap(My.Resources.FlagBackground)
        Refresh()
    End Sub

    Private Sub BoxMarker_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        _focusImage = Nothing
        Refresh()
    End Sub

    Private Sub BoxMap_DisplayBoundsChanged(ByVal sender As Object, ByVal value As GeoBounds) Handles _boxMap.DisplayBoundsChanged
        ' When the map's visible bounds change, the same coordinate maps to a new pixel, so the
        ' flag is moved.
        UpdatePosition()
    End Sub

    Private Sub BoxMap_OrientationChanged(ByVal sender As Object, ByVal value As Double) Handles _boxMap.OrientationChanged
        ' Rotation changes how coordinates map to pixels, so the flag is placed again.
        UpdatePosition()
    End Sub

    ''' <summary>
    ''' Clamps the marker's coordinate to the region where the whole flag stays inside the map, then
    ''' moves the control so the anchor sits on that coordinate.
    ''' </summary>
    Private Sub UpdatePosition()
        ' no update => no parent
        If _boxMap Is Nothing Then Exit Sub

        ' --- limit compute ---
        ' marker top left
        Dim topLeft As New PointF()
        topLeft.X = (Size.Width * OFFSET_CENTER_X) / BackgroundImage.Width
        topLeft.Y = (Size.Height * OFFSET_CENTER_Y) / BackgroundImage.Height

        ' The limits come from BaseBounds, not DisplayBounds. They are the coordinates of the
        ' anchor with the control at the map's top-left corner and at its bottom-right corner.
        Dim gba As New GeoGraphics(_boxMap.Size, _boxMap.BaseBounds, _boxMap.Orientation)
        Dim geoNorthWest As GeoCoordinate = gba.GetCoordinateFromPoint(New PointF(topLeft.X, topLeft.Y))
        Dim geoSouthEast As GeoCoordinate = gba.GetCoordinateFromPoint(New PointF(_boxMap.Width - Width + topLeft.X, _boxMap.Height - Height + topLeft.Y))

        Dim geoLimitGps As GeoBounds
        ' Min and Max sort the two corners, since at 90, 180 or 270 degrees the top-left corner is
        ' not the north-west one.
        geoLimitGps.North = Math.Max(geoNorthWest.Latitude, geoSouthEast.Latitude)
        geoLimitGps.South = Math.Min(geoNorthWest.Latitude, geoSouthEast.Latitude)
        geoLimitGps.East = Math.Max(geoNorthWest.Longitude, geoSouthEast.Longitude)
        geoLimitGps.West = Math.Min(geoNorthWest.Longitude, geoSouthEast.Longitude)

        ' if necessary, correct coordinate
        _marker.Coordinate.Longitude = Math.Min(Math.Max(_marker.Coordinate.Longitude, geoLimitGps.West), geoLimitGps.East)
        _marker.Coordinate.Latitude = Math.Min(Math.Max(_marker.Coordinate.Latitude, geoLimitGps.South), geoLimitGps.North)

        ' top left relative pixel
        Dim g As New GeoGraphics(_boxMap.Size, _boxMap.DisplayBounds, _boxMap.Orientation)
        Position = g.GetPointFromCoordinate(_marker.Coordinate)
    End Sub

    ''' <summary>
    ''' Left empty so that a painted background does not undo the transparent style.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' do nothing (prevent background painting)
    End Sub

    ''' <summary>
    ''' Draws in layers, each stretched to the control's size: hover image, then focus image, then
    ''' the flag on top, then the number.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
        e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' draw image on mouse over
        If Not _mouseImage Is Nothing Then
            e.Graphics.DrawImage(_mouseImage, New Rectangle(0, 0, Size.Width, Size.Height))
        End If

        ' draw image on focus
        If Not _focusImage Is Nothing Then
            e.Graphics.DrawImage(_focusImage, New Rectangle(0, 0, Size.Width, Size.Height))
        End If

        ' draw image background
        If Not BackgroundImage Is Nothing Then
            e.Graphics.DrawImage(BackgroundImage, New Rectangle(0, 0, Size.Width, Size.Height))
        End If

        ' draw flag number
        Using font As New Drawing.Font("Arial Narrow", 8, FontStyle.Bold)
            ' The stored number is shown plus one, so number 0 reads as 1; its position is fixed
            ' in pixels and does not scale with the control.
            e.Graphics.DrawString((_marker.Number + 1).ToString(), font, Brushes.White, 17, 12)
        End Using
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' control context menu
        If m.Msg = &H281 Then
            ' necessary because Windows does not close Form only context menu
            If ContextMenuStrip IsNot Nothing Then
                ContextMenuStrip.Close()
            End If
        End If

        ' call base class method
        MyBase.WndProc(m)
    End Sub

End Class
