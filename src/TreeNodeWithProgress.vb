' Adds a progress bar, drawn to the right of a tree node's text, to TreeNode. NodeProgressBar
' holds the bar's settings. Each setter that changes something invalidates the bar's area on the
' node's TreeView so that it gets repainted. DrawProgressBar paints the bar onto the Graphics it
' is given and stores the rectangle it used in the bar's _Bounds field. Bounds therefore describes
' the last paint, not the current settings.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports ReMediaWorld.Utility
Imports ReMediaWorld.Utility.GraphicsExtension

Public Class TreeNodeWithProgress
    Inherits TreeNode

    ''' <summary>
    ''' The bar's left edge snaps to the next multiple of this value, so bars on nodes with similar
    ''' text widths line up in columns.
    ''' </summary>
    Friend Const PROGRESS_BAR_LOCATION_TAB_OFFSET As Integer = 25
    Friend Const PROGRESS_BAR_LOCATION_OFFSET_X As Integer = 3
    Friend Const PROGRESS_BAR_LOCATION_OFFSET_Y As Integer = 3
    Friend Const PROGRESS_BAR_BORDER_WIDTH As Integer = 1
    Friend Const PROGRESS_BAR_ROUND_RADIUS As Integer = 1

    Friend ProgressBar As NodeProgressBar
    Public Sub New()
        MyBase.New()
        Me.ProgressBar = New NodeProgressBar(Me)
    End Sub
    Public Sub New(ByVal Text As String)
        MyBase.New(Text)
        Me.ProgressBar = New NodeProgressBar(Me)
    End Sub
    Friend Sub DrawProgressBar(ByVal gr As Graphics)

        If Not ProgressBar.Visible Then Exit Sub

        gr.CompositingQuality = CompositingQuality.HighQuality

        Dim pbBounds As Rectangle
        ' VB's "/" is floating-point division, so Ceiling rounds up. For example, Bounds.Right 120
        ' plus 3 gives 123, divided by 25 gives 4.92, rounded up to 5, so the left edge is 125.
        Dim NodeLeft As Integer = CInt(Math.Ceiling((Me.Bounds.Right + PROGRESS_BAR_LOCATION_OFFSET_X) / PROGRESS_BAR_LOCATION_TAB_OFFSET) * PROGRESS_BAR_LOCATION_TAB_OFFSET)
        ' The height is inset by the Y offset at top and bottom, so a 16-pixel node gives a
        ' 10-pixel bar.
        pbBounds = New Rectangle(NodeLeft, Me.Bounds.Top + PROGRESS_BAR_LOCATION_OFFSET_Y, ProgressBar.Width, Me.Bounds.Height - (PROGRESS_BAR_LOCATION_OFFSET_Y * 2))
        ProgressBar._Bounds = pbBounds
        ' The filled width scales Width by Value/Maximum. With Width 100, Value 40 and Maximum 100
        ' it is 40.
        Dim progress As New RectangleF(pbBounds.Left, pbBounds.Top, (pbBounds.Width * ProgressBar.Value / ProgressBar.Maximum), pbBounds.Height)

        ' Draw background
        If pbBounds.Width > 0 Then

            ' The background is split into an upper 35% and a lower 65% band, each with its own
            ' vertical gradient. Only the outer corners of each band are rounded, so the two bands
            ' join flat in the middle.
            Dim bgUpperRectf As New RectangleF(pbBounds.Left, pbBounds.Top, pbBounds.Width, pbBounds.Height * 0.35F)
            Dim bgUpperFill As New LinearGradientBrush(bgUpperRectf, Color.White, Color.FromArgb(100, Color.LightGray), LinearGradientMode.Vertical)
            gr.FillRoundedRectangle(bgUpperFill, bgUpperRectf, PROGRESS_BAR_ROUND_RADIUS, RectangleEdgeFilter.TopLeft Or RectangleEdgeFilter.TopRight)
            bgUpperFill.Dispose()

            Dim bgLowerRectf As New RectangleF(pbBounds.Left, pbBounds.Top + (pbBounds.Height * 0.35F), pbBounds.Width, pbBounds.Height * 0.65F)
            Dim bgLowerFill As New LinearGradientBrush(bgLowerRectf, Color.Silver, Color.FromArgb(200, Color.LightGray), LinearGradientMode.Vertical)
            gr.FillRoundedRectangle(bgLowerFill, bgLowerRectf, PROGRESS_BAR_ROUND_RADIUS, RectangleEdgeFilter.BottomLeft Or RectangleEdgeFilter.BottomRight)
            bgLowerFill.Dispose()

        End If

        ' Draw progress
        If progress.Width > 0 Then

            ' The filled part uses the same 35/65 split and is painted after the background so
            ' that it covers it.
            Dim progressUpperRectf As New RectangleF(progress.Left, progress.Top, progress.Width, progress.Height * 0.35F)
            Dim progressUpperFill As New LinearGradientBrush(progressUpperRectf, Color.FromArgb(80, Color.Lime), Color.FromArgb(180, Color.Lime), LinearGradientMode.Vertical)
            gr.FillRoundedRectangle(progressUpperFill, progressUpperRectf, PROGRESS_BAR_ROUND_RADIUS, RectangleEdgeFilter.TopLeft Or RectangleEdgeFilter.TopRight)
            progressUpperFill.Dispose()

            Dim progressLowerRectf As New RectangleF(progress.Left, progress.Top + (progress.Height * 0.35F), progress.Width, progress.Height * 0.65F)
            Dim progressLowerFill As New LinearGradientBrush(progressLowerRectf, Color.FromArgb(255, Color.LimeGreen), Color.FromArgb(200, Color.LimeGreen), LinearGradientMode.Vertical)
            gr.FillRoundedRectangle(progressLowerFill, progressLowerRectf, PROGRESS_BAR_ROUND_RADIUS, RectangleEdgeFilter.BottomLeft Or RectangleEdgeFilter.BottomRight)
            progressLowerFill.Dispose()

        End If

        ' Draw border
        If pbBounds.Width > 0 Then

            ' The border and the text are drawn last so that they sit on top of both fills.
            Using borderPen As New Pen(Color.DarkGray, PROGRESS_BAR_BORDER_WIDTH)
                gr.DrawRoundedRectangle(borderPen, pbBounds, PROGRESS_BAR_ROUND_RADIUS)
            End Using

            ' Draw Text
            Dim textSize As SizeF = gr.MeasureString(ProgressBar.Text, ProgressBar.Font)
            ' The text is centred by halving the space left over after MeasureString in each
            ' direction.
            gr.DrawString(ProgressBar.Text, ProgressBar.Font, Brushes.Black, New PointF(pbBounds.Left + (pbBounds.Width - textSize.Width) / 2, pbBounds.Top + (pbBounds.Height - textSize.Height) / 2))

        End If

    End Sub

    ' -- TreeNodeWithProgress.NodeProgressBar --

    Friend Class NodeProgressBar

        Private _Node As TreeNodeWithProgress
        Private _Visible As Boolean = True
        Private _Width As Integer = 100
        Private _Maximum As Integer = 100
        Private _Value As Integer = 0
        Private _Text As String = String.Empty
        Private _Font As Font = New Font("Microsoft Sans Serif", 7.25F)

        ''' <summary>
        ''' Written by DrawProgressBar on every paint. Until the first paint it is an empty
        ''' rectangle.
        ''' </summary>
        Friend _Bounds As Rectangle = Nothing


        Public Sub New(ByVal Node As TreeNodeWithProgress)
            Me._Node = Node
        End Sub

        Public Property Visible() As Boolean
            Get
                Return _Visible
            End Get
            Set(ByVal value As Boolean)
                ' Each setter except Font skips the invalidate when the value is unchanged.
                If Not _Visible = value Then
                    _Visible = value
                    UpdateProgress()
                End If
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _Width
            End Get
            Set(ByVal value As Integer)
                If Not Me._Width = value Then
                    ' The old area is repainted too, so a narrower bar leaves no stale pixels.
                    UpdateProgress()
                    Me._Width = value
                    UpdateProgress()
                End If
            End Set
        End Property

        Public Property Maximum() As Integer
            Get
                Return Me._Maximum
            End Get
            Set(ByVal value As Integer)
                ' For example, with Value 80, setting Maximum to 50 stores Value 50 before
                ' repainting.
                If Not Me._Maximum = value Then
                    ' Avoid a Value greater than Maximum
                    Me._Value = Math.Min(Me._Value, value)
                    Me._Maximum = value
                    UpdateProgress()
                End If
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return Me._Value
            End Get
            Set(ByVal V As Integer)
                If Not Me._Value = V Then
                    ' Only the upper limit is clamped. Setting 150 with Maximum 100 stores 100.
                    ' The change test compares the raw argument, so setting 150 again still
                    ' invalidates.
                    Me._Value = Math.Min(V, Me.Maximum)
                    UpdateProgress()
                End If
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                If Not String.Equals(Me._Text, value) Then
                    Me._Text = value
                    UpdateProgress()
                End If
            End Set
        End Property

        Public Property Font() As Font
            Get
                Return _Font
            End Get
            Set(ByVal value As Font)
                ' There is no equality check here, so every assignment triggers a repaint.
                Me._Font = value
                UpdateProgress()
            End Set
        End Property

        ''' <summary>
        ''' This reflects the rectangle from the most recent DrawProgressBar call, not the current
        ''' Width or position.
        ''' </summary>
        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return _Bounds
            End Get
        End Property

        ''' <summary>
        ''' Recomputes the same rectangle as DrawProgressBar from the current Width, grown by the
        ''' border width on every side so that the border stroke is repainted too. Only that region
        ''' of the TreeView is invalidated. Nothing happens while the node is not attached to a
        ''' TreeView.
        ''' </summary>
        Private Sub UpdateProgress()
            If _Node Is Nothing Then Exit Sub
            If _Node.TreeView Is Nothing Then Exit Sub
            Dim pbBounds As Rectangle
            Dim NodeLeft As Integer = CInt(Math.Ceiling((_Node.Bounds.Right + TreeNodeWithProgress.PROGRESS_BAR_LOCATION_OFFSET_X) / PROGRESS_BAR_LOCATION_TAB_OFFSET) * PROGRESS_BAR_LOCATION_TAB_OFFSET)
            pbBounds = New Rectangle(NodeLeft - PROGRESS_BAR_BORDER_WIDTH, _Node.Bounds.Top + PROGRESS_BAR_LOCATION_OFFSET_Y - PROGRESS_BAR_BORDER_WIDTH, Me.Width + PROGRESS_BAR_BORDER_WIDTH * 2, _Node.Bounds.Height - (PROGRESS_BAR_LOCATION_OFFSET_Y * 2) + PROGRESS_BAR_BORDER_WIDTH * 2)
            _Node.TreeView.Invalidate(pbBounds)
        End Sub

    End Class

End Class
