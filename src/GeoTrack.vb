' Draws a sequence of GPS coordinates as one thick polyline on a BoxTrackTrace map. Draw maps each
' coordinate to a point through GeoGraphics, using the map's size, display bounds and orientation.
' The pen width scales with the map's own Bounds relative to its DisplayBounds. Draw reads
' CoordinateList and Width each time it runs.
Imports System.Linq
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Diagnostics

Public Class GeoTrack

    ''' <summary>
    ''' ARGB value passed to Color.FromArgb for the track pen.
    ''' </summary>
    Private Const TRACK_COLOR As Integer = -986896
    Private Const TRACK_WIDTH_MIN As Integer = 5

    Private _boxmap As BoxTrackTrace
    Private _coordinateList As New List(Of Gps.GeoCoordinate)

    Public Sub New(ByVal boxmap As BoxTrackTrace)
        _boxmap = boxmap
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property CoordinateList() As List(Of Gps.GeoCoordinate)
        Get
            Return _coordinateList
        End Get
        Set(value As List(Of Gps.GeoCoordinate))
            ' A null list is stored as an empty one, so Draw can always read Count.
            If (value Is Nothing) Then value = New List(Of Gps.GeoCoordinate)
            ' The list is replaced only when GeoCoordinateEqualityComparer finds a difference in
            ' the sequence.
            If value.SequenceEqual(_coordinateList, New Gps.GeoCoordinateEqualityComparer()) Then Return
            _coordinateList = value
        End Set
    End Property

    Private _width As Double = 10
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property Width() As Double
        Get
            Return _width
        End Get
        Set(value As Double)
            If (value = _width) Then Return
            _width = value
        End Set
    End Property

    Public Sub Draw(ByVal g As Graphics)
        ' Skips drawing when the display bounds are invalid, there are fewer than two points, or
        ' the map has zero size. DrawLines needs at least two points.
        If Not _boxmap.DisplayBounds.Valid Or _coordinateList.Count < 2 Or _boxmap.Width = 0 Or _boxmap.Height = 0 Then Return

        Dim geoGfx As GeoGraphics
        Dim points As List(Of PointF)
        Dim watch As New Stopwatch()
        watch.Start()

        Dim trackPen As Pen
        ' The width is (Width + 6) times the ratio of the Bounds distance to the DisplayBounds
        ' distance, floored, with a minimum of 5. With Width 10 and a ratio of 0.5 this gives 8. A
        ' ratio of 0.2 gives 3.2, which floors to 3 and is raised to 5.
        Dim penWidth As Double = Math.Max(TRACK_WIDTH_MIN, Math.Floor((_width + 6) * RectangleExtension.Distance(_boxmap.Bounds) / _boxmap.DisplayBounds.Distance))
        trackPen = New Pen(Color.FromArgb(TRACK_COLOR), CSng(penWidth))
        ' Round caps and joins keep sharp turns of a thick line from showing spikes or gaps.
        trackPen.StartCap = LineCap.Round
        trackPen.EndCap = LineCap.Round
        trackPen.LineJoin = LineJoin.Round

        g.SmoothingMode = SmoothingMode.HighQuality

        geoGfx = New GeoGraphics(_boxmap.Size, _boxmap.DisplayBounds, _boxmap.Orientation)
        points = New List(Of PointF)

        Dim i As Integer
        Dim point As PointF
        For i = 0 To _coordinateList.Count - 1
            point = geoGfx.GetPointFromCoordinate(_coordinateList(i))
            points.Add(point)
        Next

        ' A single DrawLines call joins consecutive points in list order.
        g.DrawLines(trackPen, points.ToArray())
        trackPen.Dispose()

        ' Reports the time taken to build and draw the track.
        Trace.WriteLine("GeoTrack - OnPaint elapsed : " & watch.ElapsedMilliseconds.ToString() & "ms")
    End Sub
End Class
