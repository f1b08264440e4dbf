' Displays a signed angle, limited to ±90, as a gauge. SetAngle is the entry point: it stores the
' value, updates the left and right peak values, and forces a repaint. OnPaint then calls
' AnglePaint, which draws from those fields only: the two peak texts, the scaled background, the
' absolute angle, and two radial line segments. Text and lines are coloured by AngleToBrush. Each
' size change rescales the background from the resource, so paint positions and image always
' follow the control's current size.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Resources

Public Class GaugeAngle

    ''' <summary>
    ''' ARGB integer passed to Color.FromArgb for the outline brush and pen drawn behind every text
    ''' and line.
    ''' </summary>
    Private Const OUTLINE_COLOR As Integer = &HCF202020

    ''' <summary>
    ''' Every *_COEF value is a fraction of the control's Width (X) or Height (Y, HEIGHT); WIDTH and
    ''' HEIGHT coefficients size the background image.
    ''' </summary>
    Private Const ANGLE_IMAGE_WIDTH_COEF As Single = 0.9
    Private Const ANGLE_IMAGE_HEIGHT_COEF As Single = 0.78
    Private Const ANGLE_IMAGE_X_COEF As Single = 0.5
    Private Const ANGLE_IMAGE_Y_COEF As Single = 0.047
    Private Const ANGLE_LEFT_TEXT_HEIGHT_COEF As Single = 0.072
    Private Const ANGLE_LEFT_TEXT_X_COEF As Single = 0.05
    Private Const ANGLE_LEFT_TEXT_Y_COEF As Single = 0.91
    Private Const ANGLE_RIGHT_TEXT_HEIGHT_COEF As Single = 0.072
    Private Const ANGLE_RIGHT_TEXT_X_COEF As Single = 0.95
    Private Const ANGLE_RIGHT_TEXT_Y_COEF As Single = 0.91
    Private Const ANGLE_CENTER_TEXT_HEIGHT_COEF As Single = 0.14
    Private Const ANGLE_CENTER_TEXT_X_COEF As Single = 0.5
    Private Const ANGLE_CENTER_TEXT_Y_COEF As Single = 0.7

    ''' <summary>
    ''' Clamp limit in SetAngle and the divisor in AngleToBrush, so 90 maps to the far end of the
    ''' colour scale.
    ''' </summary>
    Private Const ANGLE_MAX As Single = 90
    Private Const ANGLE_INTER_1 As Double = 36
    Private Const ANGLE_INTER_2 As Double = 46
    Private Const ANGLE_INTER_3 As Double = 56
    ''' <summary>
    ''' Milliseconds a peak is held without being matched or exceeded before the next SetAngle drops
    ''' it back to the current value.
    ''' </summary>
    Private Const DISPLAY_MAX_TIMEOUT As Integer = 2000

    ' Angle
    Private _angle As Single
    ''' <summary>
    ''' Peaks are stored as non-negative magnitudes: left holds the largest -angle, right the
    ''' largest +angle.
    ''' </summary>
    Private _maxLeftAngle As Single
    Private _maxRightAngle As Single
    Private _maxLeftAngleStopWatch As New Stopwatch()
    Private _maxRightAngleStopWatch As New Stopwatch()

    ' Background
    Private _angleBackground As Image = My.Resources.GaugeAngleBackground

    '
    ' Constructor
    '
    Public Sub New()
        ' The handler is attached before Reset, so any later resize rescales the background; until
        ' the first size change the unscaled resource image is drawn.
        Me.InitializeComponent()
        AddHandler MyBase.SizeChanged, AddressOf GaugeAngle_SizeChanged
        Me.Reset()
    End Sub

    '
    ' Reset
    '
    Public Sub Reset()
        ' Reset
        _maxLeftAngle = 0
        ' The peaks are zeroed first so the SetAngle(0) below takes 0 as the new peak and restarts
        ' both stopwatches, if _angle was not already 0.
        _maxRightAngle = 0
        Me.SetAngle(0)
    End Sub

    '
    ' Set angle
    '
    Public Sub SetAngle(ByVal angle As Single)
        ' Limit angle
        angle = Math.Max(Math.Min(angle, ANGLE_MAX), -ANGLE_MAX)

        ' Check if we need to repaint
        If _angle = angle Then Return
        ' Example: 120 is clamped to 90 and -150 to -90; an unchanged clamped value returns early,
        ' with no peak update or repaint.
        _angle = angle

        ' Max left
        Dim tempAngle As Single = Math.Max(-_angle, 0) ' 0->+Inf
        ' Peaks only decay when SetAngle runs with a new value: after 2000 ms without a new peak,
        ' the old one is dropped so the current magnitude replaces it. Example: an angle of -30
        ' gives tempAngle 30; an angle of 20 gives 0.
        If _maxLeftAngleStopWatch.ElapsedMilliseconds > DISPLAY_MAX_TIMEOUT Then _maxLeftAngle = 0
        ' The <= also restarts the hold timer when the peak is merely matched. On the first call
        ' the stopwatch is not running (0 ms) and the peak is 0, so any tempAngle of 0 or more
        ' starts it.
        If _maxLeftAngle <= tempAngle Then
            _maxLeftAngle = tempAngle
            _maxLeftAngleStopWatch.Restart()
        End If

        ' Max right
        tempAngle = Math.Max(_angle, 0) ' 0->+Inf
        ' Same hold logic as the left side, applied to positive angles.
        If _maxRightAngleStopWatch.ElapsedMilliseconds > DISPLAY_MAX_TIMEOUT Then _maxRightAngle = 0
        If _maxRightAngle <= tempAngle Then
            _maxRightAngle = tempAngle
            _maxRightAngleStopWatch.Restart()
        End If

        ' Repaint
        Me.Refresh()
    End Sub

    '
    ' Angle calculation
    '
    Private Sub AnglePaint(ByVal g As Graphics)
        ' Paint
        Dim fmtCenter As New StringFormat()
        fmtCenter.LineAlignment = StringAlignment.Center

        ' Draw order sets the layering: peak texts, then the background over them, then the centre
        ' text and lines on top.
        Dim outlineBrush As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))

        ' Left
        Dim leftColor As Brush = AngleToBrush(_maxLeftAngle)
        fmtCenter.Alignment = StringAlignment.Near
        ' Font sizes are proportional to Height in points. Example: Height 200 gives 14.4 pt for
        ' the peaks and 28 pt for the centre.
        Dim fontLeft As Font = New Font("Microsoft Sans Serif", Me.Height * ANGLE_LEFT_TEXT_HEIGHT_COEF, FontStyle.Regular)
        Dim locLeft As PointF = New PointF(Me.Width * ANGLE_LEFT_TEXT_X_COEF, Me.Height * ANGLE_LEFT_TEXT_Y_COEF)
        ' Format "0°" with en-US culture rounds to a whole number and appends the degree sign,
        ' e.g. 12.6 becomes "13°". Near alignment at 5% of the width makes the left text extend
        ' rightwards.
        g.DrawOutlinedString(_maxLeftAngle.ToString("0°", Globalization.CultureInfo.GetCultureInfo("en-US")), fontLeft, leftColor, outlineBrush, locLeft, fmtCenter)

        ' Right
        Dim rightColor As Brush = AngleToBrush(_maxRightAngle)
        ' Far alignment anchored at 95% of the width makes the right text end there and extend
        ' leftwards.
        fmtCenter.Alignment = StringAlignment.Far
        Dim fontRight As Font = New Font("Microsoft Sans Serif", Me.Height * ANGLE_RIGHT_TEXT_HEIGHT_COEF, FontStyle.Regular)
        Dim locRight As PointF = New PointF(Me.Width * ANGLE_RIGHT_TEXT_X_COEF, Me.Height * ANGLE_RIGHT_TEXT_Y_COEF)
        g.DrawOutlinedString(_maxRightAngle.ToString("0°", Globalization.CultureInfo.GetCultureInfo("en-US")), fontRight, rightColor, outlineBrush, locRight, fmtCenter)

        ' Background
        Dim backgroundLoc As PointF = New PointF((Me.Width - _angleBackground.Width) * ANGLE_IMAGE_X_COEF, Me.Height * ANGLE_IMAGE_Y_COEF)
        g.DrawImage(_angleBackground, backgroundLoc)

        ' Center text
        Dim center As Single = Math.Abs(_angle)
        Dim centerColor As Brush = AngleToBrush(_angle)
        fmtCenter.Alignment = StringAlignment.Center
        Dim fontCenter As Font = New Font("Microsoft Sans Serif", Me.Height * ANGLE_CENTER_TEXT_HEIGHT_COEF, FontStyle.Regular)
        Dim locCenter As PointF = New PointF(Me.Width * ANGLE_CENTER_TEXT_X_COEF, Me.Height * ANGLE_CENTER_TEXT_Y_COEF)
        g.DrawOutlinedString(center.ToString("0°", Globalization.CultureInfo.GetCultureInfo("en-US")), fontCenter, centerColor, outlineBrush, locCenter, fmtCenter)

        ' Curve
        Dim curveWidth As Single = Me.Width * 0.009
        ' Line widths scale with Width. Example: Width 300 gives 2.7 px for the inner segment and
        ' 4.2 px for the outer one; the outlines are 1.5× that (4.05 and 6.3 px).
        Dim curveBorderWidth As Single = Me.Width * 0.014
        Dim curvePen As Pen = New Pen(centerColor)
        curvePen.StartCap = Drawing2D.LineCap.Round
        curvePen.EndCap = Drawing2D.LineCap.Round
        Dim outlinePen As Pen = New Pen(outlineBrush)
        outlinePen.StartCap = Drawing2D.LineCap.Round
        outlinePen.EndCap = Drawing2D.LineCap.Round

        ' The pivot sits at 78% of the height on the centre line. The in/out coefficients are
        ' radii as fractions of Height for the inner segment (0.29–0.475) and the outer segment
        ' (0.65–0.685).
        Dim locHeightCoef As Single = ANGLE_IMAGE_HEIGHT_COEF
        Dim locIn1Coef As Single = 0.29
        Dim locOut1Coef As Single = 0.475
        Dim locIn2Coef As Single = 0.65
        Dim locOut2Coef As Single = 0.685

        Dim p1 As New PointF()
        Dim p2 As New PointF()

        ' In
        p1.X = (Me.Width * ANGLE_IMAGE_X_COEF) + Math.Sin(_angle * Math.PI / 180) * (Me.Height * locIn1Coef)
        ' Sin gives X and minus Cos gives Y, so 0° points straight up and positive angles lean
        ' right. Example: at 90° the point is (W/2 + 0.29H, 0.78H).
        p1.Y = (Me.Height * locHeightCoef) - Math.Cos(_angle * Math.PI / 180) * (Me.Height * locIn1Coef)
        ' Out
        p2.X = (Me.Width * ANGLE_IMAGE_X_COEF) + Math.Sin(_angle * Math.PI / 180) * (Me.Height * locOut1Coef)
        p2.Y = (Me.Height * locHeightCoef) - Math.Cos(_angle * Math.PI / 180) * (Me.Height * locOut1Coef)
        ' 2nd shadow
        outlinePen.Width = curveWidth * 1.5
        ' The wider outline is drawn first and the coloured line over it, which leaves a dark
        ' border around the line.
        g.DrawLine(outlinePen, p1, p2)
        ' Paint on top
        curvePen.Width = curveWidth
        g.DrawLine(curvePen, p1, p2)

        ' In
        p1.X = (Me.Width * ANGLE_IMAGE_X_COEF) + Math.Sin(_angle * Math.PI / 180) * (Me.Height * locIn2Coef)
        p1.Y = (Me.Height * locHeightCoef) - Math.Cos(_angle * Math.PI / 180) * (Me.Height * locIn2Coef)
        ' Out
        p2.X = (Me.Width * ANGLE_IMAGE_X_COEF) + Math.Sin(_angle * Math.PI / 180) * (Me.Height * locOut2Coef)
        p2.Y = (Me.Height * locHeightCoef) - Math.Cos(_angle * Math.PI / 180) * (Me.Height * locOut2Coef)
        ' 2nd shadow
        outlinePen.Width = curveBorderWidth * 1.5
        g.DrawLine(outlinePen, p1, p2)
        ' Paint on top
        curvePen.Width = curveBorderWidth
        g.DrawLine(curvePen, p1, p2)

        ' Release what this paint made
        fmtCenter.Dispose()
        outlineBrush.Dispose()
        leftColor.Dispose()
        rightColor.Dispose()
        centerColor.Dispose()
        fontLeft.Dispose()
        fontRight.Dispose()
        fontCenter.Dispose()
        curvePen.Dispose()
        outlinePen.Dispose()
    End Sub

    '
    ' Paint event
    '
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Paint
        Dim sw As New Stopwatch()
        sw.Start()
        Me.AnglePaint(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    '
    ' Angle to brush
    '
    Private Function AngleToBrush(ByVal angle As Single) As Brush
        angle = Math.Abs(angle)
        ' Linear blend over f = |angle|/90: R = 215f+40, G = 255−255f, B = 40−40f. Example: 0°
        ' gives (40,255,40), 90° gives (255,0,0), and 45° gives about (148,128,20). The caller
        ' disposes the returned brush.
        Return New SolidBrush(Color.FromArgb(215.0F * (angle / ANGLE_MAX) + 40.0F, _
                                             -255.0F * (angle / ANGLE_MAX) + 255.0F, _
                                             -40.0F * (angle / ANGLE_MAX) + 40.0F))
    End Function

    '
    ' Size changed, resize background image
    '
    Private Sub GaugeAngle_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.ResizeBackgroundImage()
    End Sub

    Private Sub ResizeBackgroundImage()
        Dim imageSize As New SizeF(Me.Width * ANGLE_IMAGE_WIDTH_COEF, Me.Height * ANGLE_IMAGE_HEIGHT_COEF)
        ' Scaled from the resource image rather than from the current _angleBackground, so
        ' repeated resizes start from the same source image.
        Me._angleBackground = My.Resources.GaugeAngleBackground.Resize(imageSize.Width, imageSize.Height)
    End Sub

End Class
