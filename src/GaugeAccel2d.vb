' Two-axis acceleration display built on Gauge. SetAccel clamps each axis to plus or minus
' ACCEL_MAX, stores the pair, appends it to a short history and repaints. Painting centers the
' background at 95% of the control size and draws the current point as a red dot with a dark
' outline. The history is drawn as a red trail whose opacity rises from oldest to newest. Y maps
' to the horizontal axis and X to the vertical one, with positive X upward.
Option Compare Text

Imports Matrix
Imports ReMedia


Public Class GaugeAccel2d : Inherits Gauge


#Region "Constants"

    Private Const OUTLINE_COLOR As Integer = &HCF202020

    Private Const ACCEL_MAX As Single = 1.0

    Private Const MARKER_RADIUS_COEF As Single = 0.02
    ''' <summary>
    ''' Upper bound for the trail's alpha; the newest segments approach it and older ones fade
    ''' toward 0.
    ''' </summary>
    Private Const MARKER_LIST_ALPHA_COLOR As Integer = 32

#End Region

#Region "Attributes"

    Private _accelBackground As Image = My.Resources.GaugeAccel2dBackground
    Private _accelX As Single = 0
    Private _accelY As Single = 0
    ''' <summary>
    ''' History of accepted samples, oldest first, kept under 25 entries by SetAccel.
    ''' </summary>
    Private _accelList As New List(Of Accel2d)

#End Region

    ''' <summary>
    ''' One history sample: the pair passed to SetAccel, after clamping.
    ''' </summary>
    Private Class Accel2d
        Public AccelX As Single
        Public AccelY As Single

        Public Sub New(accelX As Single, accelY As Single)
            Me.AccelX = accelX
            Me.AccelY = accelY
        End Sub
    End Class

    Public Sub New()

        InitializeComponent()
        AddHandler SizeChanged, AddressOf GaugeAccel2d_SizeChanged

    End Sub

    Public Sub Reset()

        ' Clears the trail and puts the marker back at the center.
        _accelList.Clear()

        _accelX = 0
        _accelY = 0
        Refresh()

    End Sub

    Public Sub SetAccel(accelX As Single, accelY As Single)

        accelX = Math.Max(Math.Min(accelX, ACCEL_MAX), -ACCEL_MAX)
        accelY = Math.Max(Math.Min(accelY, ACCEL_MAX), -ACCEL_MAX)

        ' A sample equal to the current one is neither stored nor added to the history.
        If _accelX = accelX And _accelY = accelY Then Return
        _accelX = accelX
        _accelY = accelY

        _accelList.Add(New Accel2d(_accelX, _accelY))
        ' The count reaches 25 only right after an add, and the oldest entry is dropped then, so
        ' at most 24 samples remain.
        If _accelList.Count >= 25 Then _accelList.RemoveAt(0)

        Refresh()

    End Sub

    Private Sub GaugeAccel2d_SizeChanged(sender As Object, e As EventArgs)

        ResizeBackgroundImage()

    End Sub

    Private Sub ResizeBackgroundImage()

        Dim ImageSize As New SizeF(Width * 0.95, Height * 0.95)
        ' Scales the resource to 95% of the control size; OnPaint centers the result.
        _accelBackground = BitmapExtension.Resize(My.Resources.GaugeAccel2dBackground, ImageSize.Width, ImageSize.Height)

    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        Dim brushOutline As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))
        Dim brushRed As Brush = Brushes.Red

        ' images de l'accélerometre
        Dim barLocation As PointF = New PointF((Width - _accelBackground.Width) * 0.5F, (Height - _accelBackground.Height) * 0.5F)
        e.Graphics.DrawImage(_accelBackground, barLocation)

        Dim markerRadius As Single = Width * MARKER_RADIUS_COEF
        ' The outline circle is 10% larger and drawn first, so a thin dark ring shows around the
        ' red dot.
        Dim markerRadiusOutline As Single = markerRadius * 1.1
        ' Screen Y grows downward, so X is subtracted to draw positive values upward. Example: a
        ' 300-wide control has a 285-wide image, and accelY = 1 puts the dot at 150 + 285 * 0.47,
        ' about 284.
        Dim markerLocation As New PointF(Width * 0.5F + _accelBackground.Width * 0.47F * _accelY, Height * 0.5F - _accelBackground.Height * 0.47F * _accelX)
        e.Graphics.FillEllipse(brushOutline, markerLocation.X - markerRadiusOutline, markerLocation.Y - markerRadiusOutline, markerRadiusOutline * 2, markerRadiusOutline * 2)
        e.Graphics.FillEllipse(brushRed, markerLocation.X - markerRadius, markerLocation.Y - markerRadius, markerRadius * 2, markerRadius * 2)

        ' At least two samples are needed to form one segment.
        If _accelList.Count > 1 Then

            Dim pointList As New List(Of PointF)
            ' Round caps and joins let consecutive segments meet without gaps.
            Dim penRed As New Pen(Color.Red, markerRadius * 1.5)
            penRed.StartCap = Drawing2D.LineCap.Round
            penRed.EndCap = Drawing2D.LineCap.Round
            penRed.LineJoin = Drawing2D.LineJoin.Round
            Dim lastPoint As New PointF(Width * 0.5F + _accelBackground.Width * 0.47F * _accelList(0).AccelY, Height * 0.5F - _accelBackground.Height * 0.47F * _accelList(0).AccelX)
            For i = 1 To _accelList.Count - 1
                ' Alpha comes from integer division; with 24 samples, segment 1 gets 32 * 1 \ 24 =
                ' 1 and segment 23 gets 32 * 23 \ 24 = 30.
                penRed.Color = Color.FromArgb(MARKER_LIST_ALPHA_COLOR * i \ _accelList.Count, Color.Red)

                Dim currentPoint As New PointF(Width * 0.5F + _accelBackground.Width * 0.47F * _accelList(i).AccelY, Height * 0.5F - _accelBackground.Height * 0.47F * _accelList(i).AccelX)
                e.Graphics.DrawLine(penRed, lastPoint, currentPoint)
                lastPoint = currentPoint
            Next
            penRed.Dispose()

        End If
        brushOutline.Dispose()

        MyBase.OnPaint(e)

    End Sub

End Class
