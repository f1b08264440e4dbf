' A Windows Forms map control that places a track/trace child control and marker child controls
' over its base map. Setting the track coordinates, track width or motion measurements pushes the
' value into BoxTrackTrace1, recomputes MapBounds and repaints. Display-bound and orientation
' changes from the base class are re-raised and mirrored onto the child. Markers live in Controls,
' and each addition or removal renumbers them and raises MarkerAdded or MarkerRemoved.
' SuspendUpdate and ResumeUpdate bracket batches of changes.
Imports System.ComponentModel

Public Class BoxMap

    ''' <summary>
    ''' AddBoxMarker enforces these limits: one start marker and six time markers.
    ''' </summary>
    Public Const MARKER_START_COUNT_MAX As Integer = 1
    Public Const MARKER_TIME_COUNT_MAX As Integer = 6

    Public Event DisplayBoundsChanged(ByVal sender As Object, ByVal value As Gps.GeoBounds)
    Public Event OrientationChanged(ByVal sender As Object, ByVal value As Double)
    Public Event MarkerAdded(ByVal boxMarker As BoxMarker)
    Public Event MarkerRemoved(ByVal boxMarker As BoxMarker)

    ''' <summary>
    ''' Cleared by SuspendUpdate and set again by ResumeUpdate.
    ''' </summary>
    Private _updateEnable As Boolean = True

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' This is the Win32 WS_EX_COMPOSITED style, which double-buffers painting of this
            ' control and its overlapping children to reduce flicker.
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.    
        AddHandler BoxTrackTrace1.MouseDown, Sub(sender As Object, e As MouseEventArgs) OnMouseDown(e)
        AddHandler BoxTrackTrace1.MouseUp, Sub(sender As Object, e As MouseEventArgs) OnMouseUp(e)
        AddHandler BoxTrackTrace1.MouseMove, Sub(sender As Object, e As MouseEventArgs) OnMouseMove(e)
        AddHandler BoxTrackTrace1.MouseEnter, Sub(sender As Object, e As EventArgs) OnMouseEnter(e)
        AddHandler BoxTrackTrace1.MouseLeave, Sub(sender As Object, e As EventArgs) OnMouseLeave(e)

    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property TrackCoordinateList() As List(Of Gps.GeoCoordinate)
        Get
            Return BoxTrackTrace1.Track.CoordinateList
        End Get
        Set(ByVal value As List(Of Gps.GeoCoordinate))

            ' Default value
            If (value Is Nothing) Then
                ' Nothing becomes an empty list, so SequenceEqual below never gets a null source
                ' and clearing means an empty track.
                value = New List(Of Gps.GeoCoordinate)
            End If

            ' Detect end of changes
            If (value.SequenceEqual(BoxTrackTrace1.Track.CoordinateList, New Gps.GeoCoordinateEqualityComparer)) Then
                Exit Property
            End If

            ' Affect change
            BoxTrackTrace1.Track.CoordinateList = value

            ' Update
            UpdateMapBounds()
            BoxTrackTrace1.Refresh()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property TrackWidth() As Double
        Get
            Return BoxTrackTrace1.Track.Width
        End Get
        Set(ByVal value As Double)

            ' Detect end of changes
            If (value = BoxTrackTrace1.Track.Width) Then
                Exit Property
            End If

            ' Affect change
            BoxTrackTrace1.Track.Width = value

            ' Update
            UpdateMapBounds()
            BoxTrackTrace1.Refresh()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property TraceMotionMeasurementList() As List(Of DataAcq)
        Get
            Return BoxTrackTrace1.Trace.MotionMeasurementList
        End Get
        Set(ByVal value As List(Of DataAcq))

            ' Default value
            If (value Is Nothing) Then
                value = New List(Of DataAcq)
            End If

            ' Detect end of changes
            If (value.SequenceEqual(BoxTrackTrace1.Trace.MotionMeasurementList, New DataAcqEqualityComparer)) Then
                Exit Property
            End If

            ' Affect change
            BoxTrackTrace1.Trace.MotionMeasurementList = value

            ' Update
            UpdateMapBounds()
            BoxTrackTrace1.Refresh()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property MarkerGpsList() As List(Of GpsMarker)
        Get

            ' Design time
            If (DesignMode) Then
                Return Nothing
            End If

            Dim rslt As New List(Of GpsMarker)
            ' Reads live state from the BoxMarker child controls rather than from a stored list.
            For Each mark As BoxMarker In Controls.OfType(Of BoxMarker)()
                ' Copies, so a list handed out (and kept by a saved map) does not follow later drags.
                rslt.Add(New GpsMarker(mark.Type, mark.Number, mark.Coordinate))
            Next

            ' Sorted ascending by Number; after BoxMarkerManagement, time markers come first and
            ' the start marker comes last.
            rslt.Sort(Function(x As GpsMarker, y As GpsMarker) x.Number - y.Number)
            Return rslt

        End Get
        Set(ByVal value As List(Of GpsMarker))

            ' Default value
            If (value Is Nothing) Then
                value = New List(Of GpsMarker)
            End If

            ' Detect end of changes
            If (value.SequenceEqual(MarkerGpsList, New GpsMarkerEqualityComparer)) Then
                Exit Property
            End If

            ' Clean markers
            Do Until Controls.OfType(Of BoxMarker)().Count = 0
                Dim oldMarker As BoxMarker = Controls.OfType(Of BoxMarker)().First
                Controls.Remove(oldMarker)
                oldMarker.Dispose()
            Loop

            ' Add start markers
            Dim listStart As List(Of GpsMarker) = value.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart)
            listStart.Sort(Function(x As GpsMarker, y As GpsMarker) x.Number - y.Number)
            For Each marker As GpsMarker In listStart
                Me.AddBoxMarker(marker.Type, marker.Coordinate)
            Next

            ' Add time markers
            Dim listTime As List(Of GpsMarker) = value.FindAll(Function(x) x.Type = GpsMarkerType.TypeTime)
            listTime.Sort(Function(x As GpsMarker, y As GpsMarker) x.Number - y.Number)
            For Each marker As GpsMarker In listTime
                Me.AddBoxMarker(marker.Type, marker.Coordinate)
            Next

        End Set
    End Property

    Public Sub SuspendUpdate()
        _updateEnable = False
        BoxTrackTrace1.SuspendUpdate()
    End Sub

    Public Sub ResumeUpdate(ByVal update As Boolean)
        _updateEnable = True
        ' Map bounds are recomputed only when the caller asks; the child's own deferred work also
        ' follows the same flag.
        If update Then UpdateMapBounds()
        BoxTrackTrace1.ResumeUpdate(update)
    End Sub

    ''' <summary>
    ''' Prefers the track's bounds, inflated by half the track width (width 10 gives Inflate(5)), so
    ''' the whole drawn band fits. When those bounds are not valid, for example with no coordinates,
    ''' it falls back to the bounds of the motion measurement coordinates.
    ''' </summary>
    Private Sub UpdateMapBounds()

        ' Compute
        Dim after As Gps.GeoBounds = New Gps.GeoBounds(BoxTrackTrace1.Track.CoordinateList)
        If (after.Valid) Then
            after = after.Inflate(BoxTrackTrace1.Track.Width / 2)
        Else
            ' MapBackground and MapBounds Calulation
            Dim coordList As New List(Of Gps.GeoCoordinate)
            For Each item As DataAcq In BoxTrackTrace1.Trace.MotionMeasurementList
                coordList.Add(item.Coordinate)
            Next
            ' Whichever bounds were chosen replace MapBounds even if they are also invalid.
            after = New Gps.GeoBounds(coordList)
        End If

        ' MapBounds Change
        MapBounds = after

    End Sub

    ''' <summary>
    ''' Returns Nothing when DisplayBounds is invalid, when the type's limit is reached, or when a
    ''' time marker is requested with no start marker present. The initial Number is the count of
    ''' existing markers of that type. Controls.Add then fires ControlAdded, which renumbers all
    ''' markers.
    ''' </summary>
    Public Function AddBoxMarker(ByVal type As GpsMarkerType, ByVal coordinate As Gps.GeoCoordinate) As BoxMarker
        Dim mark As BoxMarker = Nothing
        If (Not DisplayBounds.Valid) Then
            Return Nothing
        End If
        Dim listOfAllMarker As New List(Of BoxMarker)(Controls.OfType(Of BoxMarker)())
        Dim listOfAllMarkerStart As List(Of BoxMarker) = listOfAllMarker.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart)
        Dim listOfAllMarkerTime As List(Of BoxMarker) = listOfAllMarker.FindAll(Function(x) x.Type = GpsMarkerType.TypeTime)
        Select Case type
            Case GpsMarkerType.TypeStart
                If (listOfAllMarkerStart.Count >= MARKER_START_COUNT_MAX) Then Return Nothing
                ' With the limit of one, the count here is always 0.
                mark = New BoxMarker(type, listOfAllMarkerStart.Count, coordinate)
                Me.Controls.Add(mark)
            Case GpsMarkerType.TypeTime
                If (listOfAllMarkerStart.Count = 0) Then Return Nothing
                If (listOfAllMarkerTime.Count >= MARKER_TIME_COUNT_MAX) Then Return Nothing
                mark = New BoxMarker(type, listOfAllMarkerTime.Count, coordinate)
                Me.Controls.Add(mark)
        End Select
        Return mark
    End Function

    ''' <summary>
    ''' Each assignment goes through its property setter, so Nothing becomes an empty list and the
    ''' existing controls are removed. Bounds are recomputed for the trace and track.
    ''' </summary>
    Public Sub Clear()

        ' Traces
        TraceMotionMeasurementList = Nothing
        MarkerGpsList = Nothing
        TrackCoordinateList = Nothing

        ' Trace Scale
        GeoScale = 1.0
        GeoRatioNorth = 0.0
        GeoRatioEast = 0.0

    End Sub

    Private Sub BoxMap_DisplayBoundsChanged(ByVal sender As System.Object, ByVal value As Gps.GeoBounds) Handles MyBase.DisplayBoundsChanged
        ' Re-raised with Me as sender. The child is updated only when its bounds differ, and
        ' orientation is copied too so both stay consistent before the repaint.
        RaiseEvent DisplayBoundsChanged(Me, DisplayBounds)
        If (BoxTrackTrace1.DisplayBounds <> value) Then
            BoxTrackTrace1.DisplayBounds = value
            BoxTrackTrace1.Orientation = Orientation
            BoxTrackTrace1.Refresh()
        End If
    End Sub

    Private Sub BoxMap_OrientationChanged(ByVal sender As System.Object, ByVal value As Double) Handles MyBase.OrientationChanged
        RaiseEvent OrientationChanged(Me, Orientation)
        ' Mirrors the bounds handler: bounds are pushed along with the new orientation, then the
        ' child is repainted.
        If (BoxTrackTrace1.Orientation <> value) Then
            BoxTrackTrace1.DisplayBounds = DisplayBounds
            BoxTrackTrace1.Orientation = value
            BoxTrackTrace1.Refresh()
        End If
    End Sub

    Private Sub BoxMap_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Because the child's MouseEnter is forwarded through OnMouseEnter, entering
        ' BoxTrackTrace1 also focuses the map.
        Me.Focus()
    End Sub

    Private Sub BoxMap_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' The exact type is compared, so a subclass of BoxMarker would not trigger renumbering or
        ' the events.
        If (e.Control.GetType Is GetType(BoxMarker)) Then
            BoxMarkerManagement()
            ' Raised after renumbering, so handlers see the final numbers.
            RaiseEvent MarkerAdded(e.Control)
        End If
    End Sub

    Private Sub BoxMap_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        If (e.Control.GetType Is GetType(BoxMarker)) Then
            BoxMarkerManagement()
            RaiseEvent MarkerRemoved(e.Control)
        End If
    End Sub

    ''' <summary>
    ''' Time markers are numbered 0 to n-1 in their current order, then the start marker takes n.
    ''' For example, one start and three time markers give times 0, 1, 2 and start 3.
    ''' </summary>
    Private Sub BoxMarkerManagement()

        ' Renumber
        Dim listOfAllMarker As New List(Of BoxMarker)(Controls.OfType(Of BoxMarker)())
        Dim listOfAllMarkerStart As List(Of BoxMarker) = listOfAllMarker.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart)
        listOfAllMarkerStart.Sort(Function(x, y) x.Number - y.Number)
        Dim listOfAllMarkerTime As List(Of BoxMarker) = listOfAllMarker.FindAll(Function(x) x.Type = GpsMarkerType.TypeTime)
        listOfAllMarkerTime.Sort(Function(x, y) x.Number - y.Number)

        ' If not marker start, remove all marker time
        If (listOfAllMarkerStart.Count = 0) Then
            ' The loop walks a separate list, so changes to Controls while disposing do not
            ' disturb it. Disposing a child control removes it from its parent, which fires
            ' ControlRemoved and runs this method again.
            For Each lMark As BoxMarker In listOfAllMarkerTime
                lMark.Dispose()
            Next
            ' Renumbering
        Else
            Dim numb As Integer = 0
            For Each bMark As BoxMarker In listOfAllMarkerTime
                bMark.Number = numb
                numb += 1
            Next
            For Each bMark As BoxMarker In listOfAllMarkerStart
                bMark.Number = numb
                numb += 1
            Next
        End If

    End Sub

End Class
