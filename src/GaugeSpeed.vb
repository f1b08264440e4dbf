Option Compare Text

''' <summary>
''' Speed dial: the graduated background (240 or 300 km/h, after MaxSpeed), a needle and the speed
''' in figures.
''' </summary>
Public Class GaugeSpeed

    Private Const OUTLINE_COLOR As Integer = &HCF202020

    ''' <summary>
    ''' Coefficients are fractions of the control width (X) or height (Y, HEIGHT).
    ''' </summary>
    Private Const SPEED_IMAGE_WIDTH_COEF As Single = 0.94
    Private Const SPEED_IMAGE_HEIGHT_COEF As Single = 0.94
    Private Const SPEED_CENTER_X_COEF As Single = 0.5
    Private Const SPEED_CENTER_Y_COEF As Single = 0.5
    Private Const SPEED_TEXT_HEIGHT_COEF As Single = 0.12
    Private Const SPEED_TEXT_Y_COEF As Single = 0.72
    Private Const SPEED_UNIT_TEXT_HEIGHT_COEF As Single = 0.06
    Private Const SPEED_UNIT_TEXT_Y_COEF As Single = 0.84
    Private Const NEEDLE_IN_COEF As Single = 0.06
    Private Const NEEDLE_OUT_COEF As Single = 0.4

    ''' <summary>
    ''' The dial runs from -135° (0 km/h) to +135° (full scale), 0° pointing up and positive angles
    ''' to the right.
    ''' </summary>
    Private Const DIAL_ANGLE_MIN As Single = -135
    Private Const DIAL_ANGLE_MAX As Single = 135

    ''' <summary>
    ''' A recording whose top speed is above 240 km/h gets the 300 km/h dial.
    ''' </summary>
    Private Const DIAL_240 As Single = 240
    Private Const DIAL_300 As Single = 300

    ' Speed (km/h)
    Private _speed As Single = 0
    Private _maxSpeed As Double = 0
    Private _dialSpeed As Single = DIAL_240

    ' Background
    Private _speedBackground As Image = My.Resources.Speed_240

    '
    ' Constructor
    '
    Public Sub New()
        Me.InitializeComponent()
        ' Attached after InitializeComponent, as in the other gauges.
        AddHandler MyBase.SizeChanged, AddressOf GaugeSpeed_SizeChanged
        Me.Reset()
    End Sub

    Public Sub New(ByVal maxSpeed As Double)
        Me.New()
        Me.MaxSpeed = maxSpeed
    End Sub

    ''' <summary>
    ''' Top speed of the recording (km/h); it chooses the 240 or the 300 km/h dial.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property MaxSpeed As Double
        Get
            Return _maxSpeed
        End Get
        Set(ByVal value As Double)
            _maxSpeed = value
            _dialSpeed = If(value > DIAL_240, DIAL_300, DIAL_240)
            ' Before the gauge has a size, the dial is scaled by the next SizeChanged.
            If Me.Width > 0 And Me.Height > 0 Then Me.ResizeBackgroundImage()
            Me.Refresh()
        End Set
    End Property

    '
    ' Reset
    '
    Public Sub Reset()
        Me.SetSpeed(0)
    End Sub

    '
    ' Set speed (km/h)
    '
    Public Sub SetSpeed(ByVal speed As Single)
        speed = Math.Max(speed, 0)

        ' Check if we need to repaint
        If _speed = speed Then Return
        _speed = speed

        ' Repaint
        Me.Refresh()
    End Sub

    '
    ' Speed painting
    '
    Private Sub SpeedPaint(ByVal g As Graphics)
        Dim fmtCenter As New StringFormat()
        fmtCenter.LineAlignment = StringAlignment.Center
        fmtCenter.Alignment = StringAlignment.Center

        Dim outlineBrush As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))

        ' Background
        Dim backgroundLoc As PointF = New PointF((Me.Width - _speedBackground.Width) * 0.5F, (Me.Height - _speedBackground.Height) * 0.5F)
        g.DrawImage(_speedBackground, backgroundLoc)

        ' Speed text, rounded to the km/h
        Dim fontSpeed As Font = New Font("Microsoft Sans Serif", Me.Height * SPEED_TEXT_HEIGHT_COEF, FontStyle.Regular)
        Dim locSpeed As PointF = New PointF(Me.Width * SPEED_CENTER_X_COEF, Me.Height * SPEED_TEXT_Y_COEF)
        g.DrawOutlinedString(_speed.ToString("0", Globalization.CultureInfo.GetCultureInfo("en-US")), fontSpeed, Brushes.White, outlineBrush, locSpeed, fmtCenter)
        Dim fontUnit As Font = New Font("Microsoft Sans Serif", Me.Height * SPEED_UNIT_TEXT_HEIGHT_COEF, FontStyle.Regular)
        Dim locUnit As PointF = New PointF(Me.Width * SPEED_CENTER_X_COEF, Me.Height * SPEED_UNIT_TEXT_Y_COEF)
        g.DrawOutlinedString("km/h", fontUnit, Brushes.White, outlineBrush, locUnit, fmtCenter)

        ' Needle, held at the end of the dial above its full scale
        Dim angle As Double = (DIAL_ANGLE_MIN + (DIAL_ANGLE_MAX - DIAL_ANGLE_MIN) * Math.Min(_speed, _dialSpeed) / _dialSpeed) * Math.PI / 180
        Dim center As New PointF(Me.Width * SPEED_CENTER_X_COEF, Me.Height * SPEED_CENTER_Y_COEF)
        Dim p1 As New PointF(center.X + Math.Sin(angle) * (Me.Height * NEEDLE_IN_COEF), center.Y - Math.Cos(angle) * (Me.Height * NEEDLE_IN_COEF))
        Dim p2 As New PointF(center.X + Math.Sin(angle) * (Me.Height * NEEDLE_OUT_COEF), center.Y - Math.Cos(angle) * (Me.Height * NEEDLE_OUT_COEF))

        Dim needleWidth As Single = Me.Width * 0.02F
        ' The outline pen is 1.5 times wider and drawn first, so the red needle keeps a dark border.
        Using outlinePen As New Pen(outlineBrush, needleWidth * 1.5F) With {.StartCap = Drawing2D.LineCap.Round, .EndCap = Drawing2D.LineCap.Round}
            g.DrawLine(outlinePen, p1, p2)
        End Using
        Using needlePen As New Pen(Color.Red, needleWidth) With {.StartCap = Drawing2D.LineCap.Round, .EndCap = Drawing2D.LineCap.Round}
            g.DrawLine(needlePen, p1, p2)
        End Using
        fmtCenter.Dispose()
        outlineBrush.Dispose()
        fontSpeed.Dispose()
        fontUnit.Dispose()
    End Sub

    '
    ' Paint event
    '
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.SpeedPaint(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    '
    ' Size changed, resize background image
    '
    Private Sub GaugeSpeed_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.ResizeBackgroundImage()
    End Sub

    Private Sub ResizeBackgroundImage()
        Dim imageSize As New SizeF(Me.Width * SPEED_IMAGE_WIDTH_COEF, Me.Height * SPEED_IMAGE_HEIGHT_COEF)
        ' Always scaled from the resource of the current dial, not from the image currently held.
        Dim dial As Bitmap = If(_dialSpeed = DIAL_300, My.Resources.Speed_300, My.Resources.Speed_240)
        Me._speedBackground = dial.Resize(imageSize.Width, imageSize.Height)
    End Sub

End Class
