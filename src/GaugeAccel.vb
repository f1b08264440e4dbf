' Vertical accelerometer gauge built on Gauge. SetAccel clamps the value to plus or minus
' ACCEL_MAX and stores it. It also updates a braking peak and an accelerating peak, each cleared
' once more than DISPLAY_MAX_TIMEOUT milliseconds pass without being matched. Painting draws both
' peaks as text, the bar image, a colored bar growing up or down from the middle, and the current
' magnitude, all placed as fractions of the control size. A size change rescales the bar image so
' it stays proportional.
Option Compare Text

Imports System.ComponentModel
Imports Matrix
Imports ReMedia


Public Class GaugeAccel : Inherits Gauge


#Region "Constants"

    Private Const OUTLINE_COLOR As Integer = &HCF202020

    ''' <summary>
    ''' Fractions of the control's width and height for the bar image's size and position; the text
    ''' constants below work the same way.
    ''' </summary>
    Private Const ACCEL_IMAGE_WIDTH_COEF As Single = 0.2
    Private Const ACCEL_IMAGE_HEIGHT_COEF As Single = 0.9
    Private Const ACCEL_IMAGE_X_COEF As Single = 0.55
    Private Const ACCEL_IMAGE_Y_COEF As Single = 0.05

    Private Const ACCEL_UP_TEXT_HEIGHT_COEF As Single = 0.072
    Private Const ACCEL_UP_TEXT_X_COEF As Single = 0.68
    Private Const ACCEL_UP_TEXT_Y_COEF As Single = 0.1

    Private Const ACCEL_DOWN_TEXT_HEIGHT_COEF As Single = 0.072
    Private Const ACCEL_DOWN_TEXT_X_COEF As Single = 0.68
    Private Const ACCEL_DOWN_TEXT_Y_COEF As Single = 0.9

    Private Const ACCEL_CENTER_TEXT_HEIGHT_COEF As Single = 0.1
    Private Const ACCEL_CENTER_TEXT_X_COEF As Single = 0.42
    Private Const ACCEL_CENTER_TEXT_Y_COEF As Single = 0.5

    Private Const ACCEL_MAX As Single = 2

    ''' <summary>
    ''' Milliseconds a peak stays shown before the next differing value may clear it.
    ''' </summary>
    Private Const DISPLAY_MAX_TIMEOUT As Integer = 2000

#End Region

#Region "Attributes"

    Private _accel As Single
    Private _accelDownMax As Single
    Private _accelUpMax As Single

    ''' <summary>
    ''' Each measures the time since its peak was last set; a new Stopwatch reads zero until its
    ''' first Restart.
    ''' </summary>
    Private _accelDownMaxStopWatch As New Stopwatch
    Private _accelUpMaxStopWatch As New Stopwatch

    Private _previousGaugeSize As Size

    ''' <summary>
    ''' Replaced by a resized image on every size change, where the previous image is disposed.
    ''' </summary>
    Private _accelBackground As Image = My.Resources.AccelVert

#End Region

    ''' <summary>
    ''' SizeChanged is handled here in addition to the base class's handler, so both the rounded
    ''' background and the bar image are rebuilt; Reset then sets zero peaks and a zero value.
    ''' </summary>
    Public Sub New()

        ' This method is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler SizeChanged, AddressOf GaugeAccel_SizeChanged

        Reset()

    End Sub

    Public Sub Reset()

        _accelDownMax = 0
        _accelUpMax = 0

        SetAccel(0)
        ' SetAccel returns early when the current value is already 0, so the cleared peaks are
        ' repainted here.
        Refresh()

    End Sub

    Public Sub SetAccel(accel As Single)

        ' Example: 2.7 becomes 2 and -3 becomes -2.
        accel = Math.Max(Math.Min(accel, ACCEL_MAX), -ACCEL_MAX)

        ' A repeated value returns before the peak checks, so a peak only times out when a
        ' different value arrives.
        If _accel = accel Then Return
        _accel = accel

        ' Only the negative part counts as braking; a positive value gives 0 here and only matches
        ' a zero peak.
        Dim accelDown As Single = Math.Max(-_accel, 0)
        ' Example: an up peak of 1.5 set at time 0 survives a value of 0.8 at 1 s. At 2.5 s the
        ' peak is cleared first, then 0.8 becomes the new peak and its timer restarts.
        If _accelDownMaxStopWatch.ElapsedMilliseconds > DISPLAY_MAX_TIMEOUT Then _accelDownMax = 0
        ' Less-or-equal means an equal value also restarts the timer, keeping the peak shown
        ' longer.
        If _accelDownMax <= accelDown Then
            _accelDownMax = accelDown
            _accelDownMaxStopWatch.Restart()
        End If

        Dim accelUp As Single = Math.Max(_accel, 0)
        If _accelUpMaxStopWatch.ElapsedMilliseconds > DISPLAY_MAX_TIMEOUT Then _accelUpMax = 0
        If _accelUpMax <= accelUp Then
            _accelUpMax = accelUp
            _accelUpMaxStopWatch.Restart()
        End If

        Refresh()

    End Sub

    Private Sub AccelPaint(g As Graphics)

        Dim stringFormat As New StringFormat With {.LineAlignment = StringAlignment.Center}

        Dim brushOutline As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))
        ' Brushes.Red is a shared system brush, so unlike the brushes created here it is not
        ' disposed.
        Dim brushRed As Brush = Brushes.Red

        ' a frein
        Dim accelDownMax As Double = _accelDownMax
        stringFormat.Alignment = StringAlignment.Near
        ' Font sizes are fractions of the control height, so the text scales with the gauge.
        Dim downTextHeight As Single = Height * ACCEL_DOWN_TEXT_HEIGHT_COEF
        Dim downTextLocation As New PointF(Width * ACCEL_DOWN_TEXT_X_COEF, Height * ACCEL_DOWN_TEXT_Y_COEF)
        Using font As New Font("Microsoft Sans Serif", downTextHeight, FontStyle.Regular)
            ' The custom format prints one decimal followed by a literal g, with en-US so the
            ' separator is a period; 1.5 prints as 1.5g.
            g.DrawOutlinedString(accelDownMax.ToString("0.0g", Globalization.CultureInfo.GetCultureInfo("en-US")), font, brushRed, brushOutline, downTextLocation, stringFormat)
        End Using

        ' accelerateur
        Dim accelUpMax As Double = _accelUpMax
        Dim brushDarkGreen As Brush = New SolidBrush(Color.FromArgb(60, 255, 60))
        stringFormat.Alignment = StringAlignment.Near
        Dim upTextHeight As Single = Height * ACCEL_UP_TEXT_HEIGHT_COEF
        Dim upTextLocation As New PointF(Width * ACCEL_UP_TEXT_X_COEF, Height * ACCEL_UP_TEXT_Y_COEF)
        Using font As New Font("Microsoft Sans Serif", upTextHeight, FontStyle.Regular)
            g.DrawOutlinedString(accelUpMax.ToString("0.0g", Globalization.CultureInfo.GetCultureInfo("en-US")), font, brushDarkGreen, brushOutline, upTextLocation, stringFormat)
        End Using

        ' images de l'accélerometre
        Dim barLocation As PointF = New PointF((Width - _accelBackground.Width) * ACCEL_IMAGE_X_COEF, Height * ACCEL_IMAGE_Y_COEF)
        ' The image width is already 20% of Width, so its left edge sits at (Width - 0.2 * Width)
        ' * 0.55, which is 44% of the width.
        g.DrawImage(_accelBackground, barLocation)

        ' Bars start at 48% of the height going up and at 52% going down, leaving a gap around the
        ' middle.
        Dim centerY As Single = Height * 0.48F
        ' Magnitudes between 1 and 2 draw a full half-bar while the text still shows the actual
        ' value.
        Dim accelRatio As Single = Math.Min(Math.Max(_accel, -1), 1)
        Dim barRect As New RectangleF()
        barRect.X = barLocation.X + _accelBackground.Width * 0.14F
        barRect.Width = _accelBackground.Width * 0.735F

        If accelRatio > 0 Then
            ' Example: a 360-pixel-high image and a value of 0.5 give 360 * 0.45 * 0.5 = 81
            ' pixels; on a 400-high control the bar ends at 192 and its top is at 111.
            barRect.Height = _accelBackground.Height * 0.45F * accelRatio
            barRect.Y = centerY - barRect.Height
            Dim bounds As RectangleF = barRect
            ' The gradient rectangle is one pixel larger on each side than the filled area.
            bounds.Inflate(1, 1)
            Using lgb = New Drawing2D.LinearGradientBrush(bounds, Color.White, Color.FromArgb(80, 218, 20), Drawing2D.LinearGradientMode.Horizontal)
                ' Blends from white toward the end color with a bell-shaped falloff across the
                ' bar's width.
                lgb.SetSigmaBellShape(1, 1)
                g.FillRoundedRectangle(lgb, barRect, Height * 0.01F)
            End Using
        ElseIf accelRatio < 0 Then
            barRect.Height = _accelBackground.Height * 0.45F * -accelRatio
            ' A negative value grows downward from 52% of the height by the same length rule as
            ' the positive case.
            barRect.Y = Height * 0.52F

            Dim bounds As RectangleF = barRect
            bounds.Inflate(1, 1)
            Using lgb = New Drawing2D.LinearGradientBrush(bounds, Color.White, Color.FromArgb(255, 10, 10), Drawing2D.LinearGradientMode.Horizontal)
                lgb.SetSigmaBellShape(1, 1)
                g.FillRoundedRectangle(lgb, barRect, Height * 0.01F)
            End Using
        End If

        ' acceleration courant
        Dim brushAccel As Brush = If(_accel < 0, brushRed, brushDarkGreen)
        ' Only the magnitude is printed, and its color carries the sign, with zero shown in green.
        ' Far alignment puts the text's right edge at 42% of the width, left of the bar.
        stringFormat.Alignment = StringAlignment.Far
        Dim textHeight As Single = Height * ACCEL_CENTER_TEXT_HEIGHT_COEF
        Dim textLocation As New PointF(Width * ACCEL_CENTER_TEXT_X_COEF, Height * ACCEL_CENTER_TEXT_Y_COEF)
        Using font As New Font("Microsoft Sans Serif", textHeight, FontStyle.Regular)
            g.DrawOutlinedString(Math.Abs(_accel).ToString("0.0g", Globalization.CultureInfo.GetCultureInfo("en-US")), font, brushAccel, brushOutline, textLocation, stringFormat)
        End Using
        stringFormat.Dispose()
        brushOutline.Dispose()
        brushDarkGreen.Dispose()

    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)

        Dim stopWatch As New Stopwatch()
        stopWatch.Start()

        AccelPaint(e.Graphics)

        MyBase.OnPaint(e)

    End Sub

    Private Sub GaugeAccel_SizeChanged(sender As Object, e As EventArgs)

        ResizeBackgroundImage()

    End Sub

    Private Sub ResizeBackgroundImage()

        Dim ImageSize As New SizeF(Width * ACCEL_IMAGE_WIDTH_COEF, Height * ACCEL_IMAGE_HEIGHT_COEF)
        Dim previousBackground As Image = _accelBackground
        Using accelVert As Bitmap = My.Resources.AccelVert
            ' Scales the resource to 20% of the width and 90% of the height; Using disposes the
            ' loaded resource, and the previous bar image is disposed after the swap.
            _accelBackground = BitmapExtension.Resize(accelVert, ImageSize.Width, ImageSize.Height)
        End Using
        previousBackground.Dispose()

    End Sub

End Class
