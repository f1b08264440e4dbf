''' <summary>
''' Small image laid over a BoxMap to mark a point of the trace. It is meant to stay disabled so the
''' map keeps the mouse; its Location is the marked point, at the centre of the image. It is hidden
''' until it is first placed.
''' </summary>
Public Class BoxMapCursor
    Inherits Control

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Visible = False
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' As for BoxMarker: with the empty OnPaintBackground the map shows through the
            ' transparent parts of the image.
            cp.ExStyle = cp.ExStyle Or &H20 ' WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

    Public Property Image() As Image
        Get
            Return Me.BackgroundImage
        End Get
        Set(ByVal value As Image)
            Me.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' The marked point: the control is placed so the centre of the image lies on it.
    ''' </summary>
    Public Shadows Property Location() As Point
        Get
            Return New Point(MyBase.Location.X + Width \ 2, MyBase.Location.Y + Height \ 2)
        End Get
        Set(ByVal value As Point)
            MyBase.Location = New Point(value.X - Width \ 2, value.Y - Height \ 2)
        End Set
    End Property

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        ' Above the map's trace, as BoxMarker does.
        BringToFront()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        ' do nothing (prevent background painting)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Not BackgroundImage Is Nothing Then
            e.Graphics.DrawImage(BackgroundImage, New Rectangle(0, 0, Width, Height))
        End If
        MyBase.OnPaint(e)
    End Sub

End Class
