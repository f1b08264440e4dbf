' Base control for a gauge that can be moved and zoomed inside a display area given by
' DisplayBounds. Its position is stored as the ratio of its center to that area. Its pixel size is
' the unscaled Size times Scale times DisplayScale. UpdateSize applies that size, then
' UpdateLocation re-centers the control on the stored ratio, and the Location setter keeps it a
' margin away from the display edges. Dragging with the left button moves the control and writes
' the new center back into the ratio. Ctrl+wheel and the context menu change Scale in steps of
' 0.1.
Option Compare Text

Imports System.ComponentModel
Imports ReMedia
Imports Matrix

Public Class Gauge


#Region "Constants"

    Private Const BACKGROUND_ALPHA_COLOR As Integer = 1

    ''' <summary>
    ''' Margin in unscaled pixels between the control and the edges of the display area; the
    ''' Location setter multiplies it by DisplayScale.
    ''' </summary>
    Private Const BORDER_SIZE As Single = 15.0F
    ''' <summary>
    ''' Corner radius of the rounded background before it is multiplied by Scale and DisplayScale.
    ''' </summary>
    Private Const CORNER_SIZE As Integer = 20

    ''' <summary>
    ''' Bounds for Scale; reaching either one disables the matching zoom menu item.
    ''' </summary>
    Private Const ZOOM_MAX As Single = 1.5
    Private Const ZOOM_MIN As Single = 0.5

#End Region


#Region "Attributes"

    Private _displayBounds As Rectangle
    ''' <summary>
    ''' Zoom factor, kept by the Scale setter between ZOOM_MIN and ZOOM_MAX with one decimal.
    ''' </summary>
    Private _controlScale As Single

    ''' <summary>
    ''' Center of the control as a fraction of the display area's width and height, so the control
    ''' keeps its relative place when DisplayBounds changes.
    ''' </summary>
    Private _controlLocationRatio As PointF

    ''' <summary>
    ''' Unscaled size; UpdateSize derives the real pixel size from it.
    ''' </summary>
    Private _controlSize As Size

    Private _bitmapBackground As Bitmap
    Private _bitmapRoundedBackground As Bitmap

    ''' <summary>
    ''' Cursor position in client coordinates when a left-button drag starts; MouseMove moves the
    ''' control by the offset from this point.
    ''' </summary>
    Private _mousePoint As Point
    Private _mouseDrag As Boolean

#End Region


    <Description("Echelle du controle."), DefaultValue(GetType(Single), "1,0")>
    Public Property Scale As Single
        Get
            Return _controlScale
        End Get
        Set(value As Single)

            ' Arrondi l'échelle a la premiere décimale
            value = CInt(value * 10.0F) / 10.0F

            ' CInt rounds to the nearest integer, so 1.04 becomes 10.4, then 10, then 1.0, which
            ' also absorbs float drift from repeated 0.1 steps. The menu items are updated on
            ' every set, even when the clamped value equals the current one.
            If value >= ZOOM_MAX Then
                value = ZOOM_MAX
                ZoomInToolStripMenuItem.Enabled = False
            Else
                ZoomInToolStripMenuItem.Enabled = True
            End If

            If value <= ZOOM_MIN Then
                value = ZOOM_MIN
                ZoomOutToolStripMenuItem.Enabled = False
            Else
                ZoomOutToolStripMenuItem.Enabled = True
            End If

            ' Only a real change triggers the resize, move and repaint in UpdateSize.
            If _controlScale <> value Then
                _controlScale = value
                UpdateSize()
            End If

        End Set
    End Property

    <Description("Coordonnées du coin supérieur gauche du controle."), DefaultValue(GetType(Point), "0;0")>
    Public Shadows Property Location As Point
        Get
            ' Reported relative to the display area's top-left corner, the inverse of the offset
            ' that the setter adds.
            Return New Point(MyBase.Location.X - _displayBounds.Left, MyBase.Location.Y - _displayBounds.Top)
        End Get
        Set(value As Point)
            ' In the designer the position is left to the base control.
            If MyBase.DesignMode Then Return

            ' Example: a 1600x900 area on a 900-pixel-high primary screen gives DisplayScale 1 and
            ' a margin of 15. A 200-wide control asked to go to X = 1500 would end past 1585, so
            ' it is placed at X = 1385.
            Dim controlHalfSpace As Integer = BORDER_SIZE * DisplayScale

            If value.X < controlHalfSpace Then
                value = New Point(controlHalfSpace, value.Y)
            ElseIf value.X + MyBase.Width > _displayBounds.Width - controlHalfSpace Then
                value = New Point(_displayBounds.Width - controlHalfSpace - MyBase.Width, value.Y)
            End If
            If value.Y < controlHalfSpace Then
                value = New Point(value.X, controlHalfSpace)
            ElseIf value.Y + MyBase.Height > _displayBounds.Height - controlHalfSpace Then
                value = New Point(value.X, _displayBounds.Height - controlHalfSpace - MyBase.Height)
            End If

            ' Converts back to parent coordinates by adding the display area's offset.
            MyBase.Location = New Point(value.X + _displayBounds.Left, value.Y + _displayBounds.Top)

        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DefaultValue(GetType(PointF), "0,5;0,75"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LocationRatio As PointF
        Get
            Return _controlLocationRatio
        End Get
        Set(value As PointF)
            _controlLocationRatio = value
            UpdateLocation()
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DefaultValue(GetType(Rectangle), "0;0;1600;900"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DisplayBounds As Rectangle
        Get
            Return _displayBounds
        End Get
        Set(value As Rectangle)
            _displayBounds = value
            UpdateSize()
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), DefaultValue(GetType(Single), "1!"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property DisplayScale As Single
        Get
            ' Ratio of the display area's smaller side to the primary screen height; a 1600x900
            ' area on a 1080-pixel-high screen gives 900 / 1080, about 0.83.
            Return Math.Min(_displayBounds.Width, _displayBounds.Height) / Screen.PrimaryScreen.Bounds.Height
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)>
    Protected Property Size As Size
        Get
            Return _controlSize
        End Get
        Set(value As Size)
            _controlSize = value
            UpdateSize()
        End Set
    End Property

    <Description("Coordonnées du centre du controle."), DefaultValue(GetType(Point), "0;0")>
    Protected Property ControlLocation As PointF
        Get
            ' Center in display-relative pixels; a ratio of (0.5, 0.75) in a 1600x900 area gives
            ' (800, 675).
            Return New PointF(_displayBounds.Width * _controlLocationRatio.X, _displayBounds.Height * _controlLocationRatio.Y)
        End Get
        Set(value As PointF)
            ' Stores only the ratio and does not move the control; UpdateLocation applies it on
            ' the next resize.
            _controlLocationRatio = New PointF(value.X / _displayBounds.Width, value.Y / _displayBounds.Height)
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)

        If Not _bitmapRoundedBackground Is Nothing Then
            ' affichage du background image (petites transformations pour diminution de la latence)
            e.Graphics.DrawImage(_bitmapRoundedBackground, Point.Empty)
        End If

        MyBase.OnPaintBackground(e)

    End Sub

    Private Sub Gauge_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        BringToFront()
        Focus()

    End Sub

    Private Sub Gauge_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

        ' Rebuilds the rounded background at the new pixel size and disposes the previous one. The
        ' corner radius uses the same factors as the size, so 20 * 1.2 * 1 gives 24.
        If Not _bitmapBackground Is Nothing Then
            Using bitmapResized As Bitmap = _bitmapBackground.Resize(Width, Height)
                _bitmapRoundedBackground?.Dispose()
                _bitmapRoundedBackground = bitmapResized.MakeRoundedImage(CORNER_SIZE * _controlScale * DisplayScale)
            End Using
        End If

    End Sub

    Private Sub Gauge_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        ' Only the left button starts a drag, but any button brings the control to the front and
        ' focuses it.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _mouseDrag = True
            _mousePoint = e.Location
        End If

        BringToFront()
        Focus()

    End Sub

    Private Sub Gauge_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp

        ' Any button release ends the drag.
        _mouseDrag = False

    End Sub

    Private Sub Gauge_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        If _mouseDrag Then
            ' e.Location is client-relative, so moving by the offset from the grab point keeps the
            ' cursor over the same spot. The clamped position is then read back and stored as a
            ' center ratio, so later resizes keep the dragged place.
            Location = New Point(Location.X + e.Location.X - _mousePoint.X, Location.Y + e.Location.Y - _mousePoint.Y)
            ControlLocation = New PointF(Location.X + Width / 2, Location.Y + Height / 2)
        End If

    End Sub

    Private Sub Gauge_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

        ' The Scale change below resizes, moves and refreshes the control, all between the suspend
        ' and resume calls.
        ControlDrawing.SuspendDrawing(Me)

        ' Without Ctrl the wheel does nothing. Each event changes Scale by one 0.1 step, whatever
        ' the size of Delta.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If e.Delta > 0 Then
                Scale += 0.1F
            ElseIf e.Delta < 0 Then
                Scale -= 0.1F
            End If
        End If

        ControlDrawing.ResumeDrawing(Me, False)

    End Sub

    Private Sub Gauge_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter

        ' Taking focus on hover lets wheel messages reach this control without a click.
        Focus()

    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click

        ' Hides the gauge without removing or disposing it.
        Visible = False

    End Sub

    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomInToolStripMenuItem.Click

        Scale += 0.1F

    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomOutToolStripMenuItem.Click

        Scale -= 0.1F

    End Sub

    Private Sub ContextMenuStrip1_Click(sender As Object, e As EventArgs) Handles ContextMenuStrip1.Click

        ContextMenuStrip1.Close()

    End Sub

    Private Sub UpdateSize()

        ' 300x200 at Scale 1.2 and DisplayScale 1 gives 360x240.
        MyBase.Size = New Size(_controlSize.Width * _controlScale * DisplayScale, _controlSize.Height * _controlScale * DisplayScale)

        ' Re-centering is needed because a size change alone keeps the top-left corner fixed.
        UpdateLocation()
        MyBase.Refresh()

    End Sub

    Private Sub UpdateLocation()

        ' Example: center (800, 675) with size 360x240 gives a top-left corner of (620, 555), to
        ' which the Location setter then applies the edge margin.
        Location = New Point(ControlLocation.X - (Width / 2), ControlLocation.Y - (Height / 2))

    End Sub

End Class
