Option Compare Text

''' <summary>
''' Shows the track of a map, north up, and one or more position markers on it.
''' </summary>
Public Class GaugeMap

    Private Const OUTLINE_COLOR As Integer = &HCF202020
    Private Const TRACK_COLOR As Integer = &HFFF0F0F0

    ''' <summary>
    ''' The track is fitted inside the gauge less this margin on every side, keeping its shape.
    ''' </summary>
    Private Const MAP_MARGIN_COEF As Single = 0.08
    ''' <summary>
    ''' Fractions of the smaller side of the control.
    ''' </summary>
    Private Const TRACK_WIDTH_COEF As Single = 0.025
    Private Const MARKER_RADIUS_COEF As Single = 0.035

    ''' <summary>
    ''' One position drawn on the track.
    ''' </summary>
    Private Class MapMarker
        Public Coordinate As Gps.GeoCoordinate
        Public Color As Color

        Public Sub New(ByVal coordinate As Gps.GeoCoordinate, ByVal color As Color)
            Me.Coordinate = coordinate
            Me.Color = color
        End Sub
    End Class

    Private _map As MapFile = Nothing
    ''' <summary>
    ''' Indexed as given to SetMarkerLocation; an index never set holds Nothing.
    ''' </summary>
    Private _markerList As New List(Of MapMarker)

    ' Projection of the track into the control, rebuilt on map and size changes
    Private _geoGraphics As GeoGraphics = Nothing
    Private _trackPoints As PointF() = New PointF() {}

    '
    ' Constructor
    '
    Public Sub New()
        Me.InitializeComponent()
        AddHandler MyBase.SizeChanged, AddressOf GaugeMap_SizeChanged
        Me.Reset()
    End Sub

    Public Sub New(ByVal map As MapFile)
        Me.New()
        Me.Map = map
    End Sub

    ''' <summary>
    ''' The map whose track is drawn; Nothing draws no track.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property Map As MapFile
        Get
            Return _map
        End Get
        Set(ByVal value As MapFile)
            _map = value
            Me.UpdateProjection()
            Me.Refresh()
        End Set
    End Property

    '
    ' Reset: removes every marker
    '
    Public Sub Reset()
        _markerList.Clear()
        Me.Refresh()
    End Sub

    '
    ' Set marker location
    '
    Public Sub SetMarkerLocation(ByVal index As Integer, ByVal coordinate As Gps.GeoCoordinate, ByVal color As Color)
        While _markerList.Count <= index
            _markerList.Add(Nothing)
        End While

        ' Check if we need to repaint
        If _markerList(index) IsNot Nothing AndAlso _markerList(index).Coordinate = coordinate AndAlso _markerList(index).Color = color Then Return
        _markerList(index) = New MapMarker(coordinate, color)

        ' Repaint
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Fits the track bounds into the control less the margins, widening the short side so that
    ''' north-south and east-west metres get the same number of pixels.
    ''' </summary>
    Private Sub UpdateProjection()
        _geoGraphics = Nothing
        _trackPoints = New PointF() {}
        If _map Is Nothing Then Return

        Dim bounds As Gps.GeoBounds = _map.TrackCoordinateBounds
        Dim areaSize As New Size(CInt(Me.Width * (1 - 2 * MAP_MARGIN_COEF)), CInt(Me.Height * (1 - 2 * MAP_MARGIN_COEF)))
        If Not bounds.Valid Or areaSize.Width <= 0 Or areaSize.Height <= 0 Then Return

        Dim northSouth As Double = bounds.NorthSouthDistance
        Dim westEast As Double = bounds.WestEastDistance
        Dim marginNorthSouth As Double = Math.Max(0.0, westEast * areaSize.Height / areaSize.Width - northSouth)
        Dim marginWestEast As Double = Math.Max(0.0, northSouth * areaSize.Width / areaSize.Height - westEast)
        bounds = bounds.Inflate(marginNorthSouth / 2.0, marginWestEast / 2.0)

        _geoGraphics = New GeoGraphics(areaSize, bounds, 0)
        _trackPoints = _map.TrackCoordinateList.Select(Function(c) Me.GetPoint(c)).ToArray()
    End Sub

    Private Function GetPoint(ByVal coordinate As Gps.GeoCoordinate) As PointF
        Dim point As PointF = _geoGraphics.GetPointFromCoordinate(coordinate)
        Return New PointF(point.X + Me.Width * MAP_MARGIN_COEF, point.Y + Me.Height * MAP_MARGIN_COEF)
    End Function

    '
    ' Map painting
    '
    Private Sub MapPaint(ByVal g As Graphics)
        If _geoGraphics Is Nothing Then Return

        Dim side As Single = Math.Min(Me.Width, Me.Height)
        Dim outlineBrush As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))

        ' Track: a wider dark line first, so the light track keeps a border
        If _trackPoints.Length > 1 Then
            Dim trackWidth As Single = Math.Max(1.0F, side * TRACK_WIDTH_COEF)
            Using outlinePen As New Pen(outlineBrush, trackWidth * 2) With {.StartCap = Drawing2D.LineCap.Round, .EndCap = Drawing2D.LineCap.Round, .LineJoin = Drawing2D.LineJoin.Round}
                g.DrawLines(outlinePen, _trackPoints)
            End Using
            Using trackPen As New Pen(Color.FromArgb(TRACK_COLOR), trackWidth) With {.StartCap = Drawing2D.LineCap.Round, .EndCap = Drawing2D.LineCap.Round, .LineJoin = Drawing2D.LineJoin.Round}
                g.DrawLines(trackPen, _trackPoints)
            End Using
        End If

        ' Markers, the dark circle 20% larger gives each dot a rim
        Dim radius As Single = side * MARKER_RADIUS_COEF
        Dim radiusOutline As Single = radius * 1.2F
        For Each marker As MapMarker In _markerList
            If marker Is Nothing Then Continue For
            Dim p As PointF = Me.GetPoint(marker.Coordinate)
            g.FillEllipse(outlineBrush, p.X - radiusOutline, p.Y - radiusOutline, radiusOutline * 2, radiusOutline * 2)
            Using markerBrush As New SolidBrush(marker.Color)
                g.FillEllipse(markerBrush, p.X - radius, p.Y - radius, radius * 2, radius * 2)
            End Using
        Next
        outlineBrush.Dispose()
    End Sub

    '
    ' Paint event
    '
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.MapPaint(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    '
    ' Size changed, the track is projected again
    '
    Private Sub GaugeMap_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.UpdateProjection()
    End Sub

End Class
