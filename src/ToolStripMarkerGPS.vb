' Tool strip whose two buttons place a start marker or a time marker on a map, each button enabled
' from how many markers of each type the map holds. The map field is WithEvents, so replacing it
' in the second constructor moves the MarkerAdded and MarkerRemoved handling onto the given map.
Imports System.Windows.Forms

Public Class ToolStripMarkerGPS
    Inherits ToolStrip

    'Private
    Private WithEvents BoxMap As BoxMapTrackManager

    'Public
    Public Sub New()
        MyBase.New()
        Me.BoxMap = New BoxMapTrackManager()

        InitializeComponent()

        ToolStripButtonMarkerStartAdd.ToolTipText = ResourceManager.GetText("map", "add_lap_marker_selection_tip")
        ToolStripButtonMarkerTimeAdd.ToolTipText = ResourceManager.GetText("map", "add_intermediate_marker_selection_tip")

        ' These states fit a map without markers, since a time marker needs a start marker first.
        ToolStripButtonMarkerStartAdd.Enabled = True
        ToolStripButtonMarkerTimeAdd.Enabled = False
    End Sub

    Public Sub New(ByVal boxMap As BoxMapTrackManager)
        Me.New()
        Me.BoxMap = boxMap
        ' The buttons follow the markers the map already holds.
        BoxMap_MarkerChanged(Nothing)
    End Sub

    ' ------------------------------------------------------------

    Private Sub ToolStripButtonMarkerStartAdd_Click(sender As Object, e As EventArgs) Handles ToolStripButtonMarkerStartAdd.Click
        ' The fixed point becomes a coordinate through the map's current size, display bounds and
        ' orientation; Nothing means no marker was added, so nothing gets focus.
        Dim marker As BoxMarker = Me.BoxMap.AddBoxMarker(GpsMarkerType.TypeStart, New GeoGraphics(Me.BoxMap.Size, Me.BoxMap.DisplayBounds, Me.BoxMap.Orientation).GetCoordinateFromPoint(New PointF(10.5625, 48.140625)))
        If (marker IsNot Nothing) Then
            marker.Focus()
        End If
    End Sub

    Private Sub ToolStripButtonMarkerTimeAdd_Click(sender As Object, e As EventArgs) Handles ToolStripButtonMarkerTimeAdd.Click
        Dim marker As BoxMarker = Me.BoxMap.AddBoxMarker(GpsMarkerType.TypeTime, New GeoGraphics(Me.BoxMap.Size, Me.BoxMap.DisplayBounds, Me.BoxMap.Orientation).GetCoordinateFromPoint(New PointF(10.5625, 48.140625)))
        If (marker IsNot Nothing) Then
            marker.Focus()
        End If
    End Sub


    Private Sub BoxMap_MarkerChanged(ByVal BoxMarker As BoxMarker) Handles BoxMap.MarkerAdded, BoxMap.MarkerRemoved
        Dim lstGpsMarkerStartButton As Generic.List(Of GpsMarker) = Me.BoxMap.MarkerGpsList.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart)
        Dim lstGpsMarkerTimeButton As Generic.List(Of GpsMarker) = Me.BoxMap.MarkerGpsList.FindAll(Function(x) x.Type = GpsMarkerType.TypeTime)
        ' Counts are recomputed from MarkerGpsList on each add or remove and the argument is
        ' unused, so the constructor can pass Nothing; the time button also needs at least one
        ' start marker.
        ToolStripButtonMarkerStartAdd.Enabled = lstGpsMarkerStartButton.Count < BoxMapTrackManager.MARKER_START_COUNT_MAX
        ToolStripButtonMarkerTimeAdd.Enabled = lstGpsMarkerStartButton.Count > 0 And lstGpsMarkerTimeButton.Count < BoxMapTrackManager.MARKER_TIME_COUNT_MAX
    End Sub
End Class
