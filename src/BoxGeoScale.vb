Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class BoxGeoScale

#Region "Constants"
    ''' <summary>
    ''' The indicator labels the ground distance covered by 100 pixels of control width.
    ''' </summary>
    Private Const SCALE_WIDTH As Integer = 100
    Private Const SCALE_HEIGHT As Integer = 6
    Private Const BORDER_WIDTH As Integer = 5
    Private Const BORDER_HEIGHT As Integer = 3
    Private Const SEP As Integer = 5
#End Region

#Region "Fields"
    Private _text As String
    Private _scalePoints() As Point = New Point(3) {}
    Private _controlSize As Size
    Private _controlLocation As Point

#End Region

    Public Sub New()
        InitializeComponent()
        Me.SetScaleText(1.ToString("0.0") + "km")
    End Sub

#Region "Public Methods"

    Public Sub SetScale(ByVal imageSize As System.Drawing.Size, ByVal geoBounds As Gps.GeoBounds, ByVal orientation As Double)
        ' At 90 and 270 degrees the control's width spans north-south. For example, 2000 m over
        ' 800 px gives 250 m. Values above 1000 switch to km with one decimal, such as 1500 giving
        ' "1.5km".
        Dim distance As Double = If((orientation = 90.0 Or orientation = 270.0), ((geoBounds.NorthSouthDistance / imageSize.Width) * SCALE_WIDTH), ((geoBounds.WestEastDistance / imageSize.Width) * SCALE_WIDTH))
        If (distance <= 1000.0) Then
            SetScaleText(distance.ToString("0") + "m")
        Else
            SetScaleText((distance / 1000.0).ToString("0.0") + "km")
        End If
    End Sub

    ''' <summary>
    ''' Shows the text above a SCALE_WIDTH bracket and sizes the control to them; SizeChanged keeps
    ''' the right edge in place.
    ''' </summary>
    Public Sub SetScaleText(ByVal text As String)
        _text = text
        Dim textSize As Size = TextRenderer.MeasureText(_text, Me.Font)
        Dim top As Integer = BORDER_HEIGHT + textSize.Height + SEP
        _scalePoints = New Point() {New Point(BORDER_WIDTH, top), New Point(BORDER_WIDTH, top + SCALE_HEIGHT), New Point(BORDER_WIDTH + SCALE_WIDTH, top + SCALE_HEIGHT), New Point(BORDER_WIDTH + SCALE_WIDTH, top)}
        _controlSize = New Size(BORDER_WIDTH * 2 + Math.Max(textSize.Width, SCALE_WIDTH), top + SCALE_HEIGHT + BORDER_HEIGHT)
        BoxGeoScale_SizeChanged(Me, EventArgs.Empty)
        Invalidate()
    End Sub

#End Region

#Region "Private methods"

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using brush As New SolidBrush(Me.ForeColor), pen As New Pen(Me.ForeColor, 1)
            e.Graphics.DrawString(_text, Me.Font, brush, BORDER_WIDTH, BORDER_HEIGHT)
            e.Graphics.DrawLines(pen, Me._scalePoints)
        End Using
    End Sub

    Private Sub BoxGeoScale_LocationChanged(sender As Object, e As EventArgs) Handles MyBase.LocationChanged
    End Sub

    Private Sub BoxGeoScale_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        ' Any resize is undone back to _controlSize while the right edge is kept in place.
        If _controlSize <> Me.Size Then
            Me.Bounds = New Rectangle(New Point(Me.Location.X + Me.Size.Width - _controlSize.Width, Me.Location.Y), _controlSize)
        End If

    End Sub
#End Region

End Class
