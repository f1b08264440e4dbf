' Stand-in for ReMediaWorld.Utility (a drawing helper library not to be had here): rounded rectangles,
' outlined text, bitmap resizing and rounding, and suspending a control's drawing.

Namespace ReMediaWorld.Utility

    ''' <summary>
    ''' The corners of a rectangle that are rounded.
    ''' </summary>
    <Flags()> Public Enum RectangleEdgeFilter
        None = 0
        TopLeft = 1
        TopRight = 2
        BottomLeft = 4
        BottomRight = 8
        All = TopLeft Or TopRight Or BottomLeft Or BottomRight
    End Enum

    Public Module GraphicsExtension

        <Extension()> Public Sub FillRoundedRectangle(ByVal g As Graphics, ByVal brush As Brush, ByVal rect As RectangleF, ByVal radius As Single, Optional ByVal filter As RectangleEdgeFilter = RectangleEdgeFilter.All)
            Using path As GraphicsPath = GetRoundedRectanglePath(rect, radius, filter)
                g.FillPath(brush, path)
            End Using
        End Sub

        <Extension()> Public Sub DrawRoundedRectangle(ByVal g As Graphics, ByVal pen As Pen, ByVal rect As RectangleF, ByVal radius As Single, Optional ByVal filter As RectangleEdgeFilter = RectangleEdgeFilter.All)
            Using path As GraphicsPath = GetRoundedRectanglePath(rect, radius, filter)
                g.DrawPath(pen, path)
            End Using
        End Sub

        ''' <summary>
        ''' Draws the text filled with fill inside an outline of outline, about an eighth of the text height wide.
        ''' </summary>
        <Extension()> Public Sub DrawOutlinedString(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal fill As Brush, ByVal outline As Brush, ByVal location As PointF, ByVal format As StringFormat)
            Dim emSize As Single = g.DpiY * font.SizeInPoints / 72.0F
            Dim smoothing As SmoothingMode = g.SmoothingMode

            Using path As New GraphicsPath, pen As New Pen(outline, Math.Max(1.0F, emSize / 8.0F)) With {.LineJoin = LineJoin.Round}
                path.AddString(text, font.FontFamily, CInt(font.Style), emSize, location, format)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.DrawPath(pen, path)
                g.FillPath(fill, path)
            End Using

            g.SmoothingMode = smoothing
        End Sub

        ''' <summary>
        ''' Outline of rect whose corners named by filter are arcs of the given radius.
        ''' </summary>
        Public Function GetRoundedRectanglePath(ByVal rect As RectangleF, ByVal radius As Single, ByVal filter As RectangleEdgeFilter) As GraphicsPath
            Dim path As New GraphicsPath
            Dim d As Single = Math.Min(radius * 2, Math.Min(rect.Width, rect.Height))

            If d <= 0 OrElse filter = RectangleEdgeFilter.None Then
                path.AddRectangle(rect)
                Return path
            End If

            If (filter And RectangleEdgeFilter.TopLeft) <> 0 Then path.AddArc(rect.X, rect.Y, d, d, 180, 90) Else path.AddLine(rect.X, rect.Y, rect.X, rect.Y)
            If (filter And RectangleEdgeFilter.TopRight) <> 0 Then path.AddArc(rect.Right - d, rect.Y, d, d, 270, 90) Else path.AddLine(rect.Right, rect.Y, rect.Right, rect.Y)
            If (filter And RectangleEdgeFilter.BottomRight) <> 0 Then path.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90) Else path.AddLine(rect.Right, rect.Bottom, rect.Right, rect.Bottom)
            If (filter And RectangleEdgeFilter.BottomLeft) <> 0 Then path.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90) Else path.AddLine(rect.X, rect.Bottom, rect.X, rect.Bottom)
            path.CloseFigure()

            Return path
        End Function

    End Module

    Public Module BitmapExtension

        ''' <summary>
        ''' A copy of the bitmap stretched to width x height.
        ''' </summary>
        <Extension()> Public Function Resize(ByVal bitmap As Bitmap, ByVal width As Integer, ByVal height As Integer) As Bitmap
            Dim result As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)

            Using g As Graphics = Graphics.FromImage(result)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                g.DrawImage(bitmap, New Rectangle(0, 0, width, height))
            End Using

            Return result
        End Function

        ''' <summary>
        ''' A copy of the bitmap whose corners, rounded with the given radius, are transparent.
        ''' </summary>
        <Extension()> Public Function MakeRoundedImage(ByVal bitmap As Bitmap, ByVal radius As Single) As Bitmap
            Dim result As New Bitmap(bitmap.Width, bitmap.Height, Imaging.PixelFormat.Format32bppArgb)

            Using g As Graphics = Graphics.FromImage(result), brush As New TextureBrush(bitmap),
                  path As GraphicsPath = GetRoundedRectanglePath(New RectangleF(0, 0, bitmap.Width, bitmap.Height), radius, RectangleEdgeFilter.All)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.FillPath(brush, path)
            End Using

            Return result
        End Function

    End Module

    ''' <summary>
    ''' Holds a control's layout and drawing while it is changed in several steps.
    ''' </summary>
    Public Module ControlDrawing

        Public Sub SuspendDrawing(ByVal control As Control)
            control.SuspendLayout()
        End Sub

        ''' <summary>
        ''' redraw: repaint the control at once.
        ''' </summary>
        Public Sub ResumeDrawing(ByVal control As Control, ByVal redraw As Boolean)
            control.ResumeLayout()
            If redraw Then control.Refresh()
        End Sub

    End Module

End Namespace
