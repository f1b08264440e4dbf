' Draws recorded motion measurements as a polyline on a BoxTrackTrace, colouring each segment by
' acceleration. Draw reads the owner's display bounds, size and orientation, converts each
' measurement's coordinate with GeoGraphics, and joins consecutive points. The list is replaced
' through MotionMeasurementList, which does not repaint, so the owner is refreshed afterwards.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class GeoTrace

#Region "Constants"
    ' **************************************************************************
    ' Constants
    Private Const TRACE_WIDTH_MIN = 1 ' pixel
    Private Const TRACE_WIDTH_MAX = 3 ' pixel
    ''' <summary>
    ''' Line width is this factor divided by the display bounds' distance, kept between 1 and 3
    ''' pixels; a distance of 2000 gives 2.
    ''' </summary>
    Private Const TRACE_WIDTH_FACTOR = 4000

    ''' <summary>
    ''' Only the pen's starting colour; every drawn segment replaces it.
    ''' </summary>
    Private Const TRACE_DEFAULT_COLOR = &HFFFF0000 ' red
    Private Const TRACE_COLOR_COMPOSANT_MAX_VAL = 255
    Private Const TRACE_COLOR_COMPOSANT_MIN_VAL = 80
    Private Const TRACE_ACCEL_COLOR_COEF = 2.0
#End Region

    ' **************************************************************************
    ' Properties
    Private _boxmap As BoxTrackTrace
    Private _motionMeasurementList As New List(Of DataAcq)

    ' **************************************************************************
    ' Constructors
    Public Sub New(ByVal boxmap As BoxTrackTrace)
        _boxmap = boxmap
    End Sub

    ' **************************************************************************
    ' Methods
    Public Sub Draw(ByVal g As Graphics)
        ' correct range ?
        If Not _boxmap.DisplayBounds.Valid Then Exit Sub

        ' gps data
        If _motionMeasurementList.Count < 2 Then Exit Sub

        ' empty box
        If _boxmap.Width = 0 Or _boxmap.Height = 0 Then Exit Sub

        ' chrono start
        Dim sw As New Stopwatch
        sw.Restart()

        ' pen definition
        Dim lineWidth As Double = System.Math.Max(TRACE_WIDTH_MIN, System.Math.Min(TRACE_WIDTH_MAX, TRACE_WIDTH_FACTOR / _boxmap.DisplayBounds.Distance))
        Dim pen As New Pen(Color.FromArgb(TRACE_DEFAULT_COLOR), lineWidth)
        pen.StartCap = LineCap.Round
        pen.EndCap = LineCap.Round
        pen.LineJoin = LineJoin.Round

        g.SmoothingMode = SmoothingMode.HighQuality

        ' geo graphics computation
        Dim gg As New GeoGraphics(_boxmap.Size, _boxmap.DisplayBounds, _boxmap.Orientation)

        ' trace plotting
        Dim ptPrev, ptCurr As PointF

        For Each measure As DataAcq In MotionMeasurementList
            ptCurr = gg.GetPointFromCoordinate(measure.Coordinate)

            ' The first point only seeds ptPrev. Each later point draws a segment back to the
            ' previous one, coloured by the later point's AccelX.
            If measure IsNot MotionMeasurementList.First Then
                ' Accel=> Speed
                Dim coef As Double = measure.AccelX * TRACE_ACCEL_COLOR_COEF
                ' Positive acceleration raises green and negative raises red, each clamped to
                ' 80..255; blue is 0, raised to 80. Example: AccelX 0.2 gives coef 0.4, red -102
                ' clamped to 80 and green 102, so (80, 102, 80).
                Dim r As Integer = -coef * TRACE_COLOR_COMPOSANT_MAX_VAL
                Dim v As Integer = coef * TRACE_COLOR_COMPOSANT_MAX_VAL
                Dim b As Integer = 0

                ' limit range
                r = Math.Max(Math.Min(r, TRACE_COLOR_COMPOSANT_MAX_VAL), TRACE_COLOR_COMPOSANT_MIN_VAL)
                v = Math.Max(Math.Min(v, TRACE_COLOR_COMPOSANT_MAX_VAL), TRACE_COLOR_COMPOSANT_MIN_VAL)
                b = Math.Max(Math.Min(b, TRACE_COLOR_COMPOSANT_MAX_VAL), TRACE_COLOR_COMPOSANT_MIN_VAL)

                pen.Color = Color.FromArgb(r, v, b)

                ' draw line
                g.DrawLine(pen, ptCurr, ptPrev)
            End If

            ptPrev = ptCurr
        Next
        pen.Dispose()

        ' chrono stop
        Trace.WriteLine("GeoTrace - OnPaint elapsed : " + sw.ElapsedMilliseconds.ToString + "ms")
    End Sub

    ' **************************************************************************
    ' Properties
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property MotionMeasurementList() As List(Of DataAcq)
        Get
            ' Returns the list itself, so changes made through it appear at the next paint.
            Return _motionMeasurementList
        End Get
        Set(ByVal value As List(Of DataAcq))
            ' Nothing is stored as an empty list, so Draw never gets a null list.
            If value Is Nothing Then value = New List(Of DataAcq)

            ' A list equal item by item under DataAcqEqualityComparer keeps the current instance.
            If value.SequenceEqual(_motionMeasurementList, New DataAcqEqualityComparer) Then Exit Property

            _motionMeasurementList = value
        End Set
    End Property

End Class
