' Shows a borderless, per-pixel-alpha window that floats over an owner control and follows it on
' screen. The Owner setter hooks the owner control and its top-level form, so moves, hiding and
' minimizing carry over to this window, and Location is kept relative to the owner's client
' origin. Refresh paints through OnPaintBackground and OnPaint into an ARGB bitmap and pushes it
' with UpdateLayeredWindow, so drawing changes appear only after Refresh is called. Mouse messages
' are caught in WndProc and re-raised through this class's own events.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Class FormTransparent
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Holds the last frame Refresh rendered; each Refresh replaces it, and DrawToBitmap copies it.
  ''' </summary>
  Private _renderingBitmap As Bitmap
  Private _owner As Control
  ''' <summary>
  ''' Screen position of the owner control's client origin, cached when the owner is set and updated
  ''' on every move; Location is measured from it.
  ''' </summary>
  Private _ownerLocation As Point
  Private _visible As Boolean = False
  ''' <summary>
  ''' Set while the top-level form is minimized, so that only the resize that follows a minimize
  ''' starts the restore timer.
  ''' </summary>
  Private _stateRestore As Boolean = False
  Private _visibleRestore As Boolean = False
  ''' <summary>
  ''' Delays restoring visibility after the top-level form comes back from minimized.
  ''' </summary>
  Private WithEvents _timerRestore As New System.Windows.Forms.Timer

#Region " ... GDI ... "

  ''' <summary>
  ''' Pack 1 keeps the four bytes in the layout the native call reads through its pointer.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure BLENDFUNCTION
    Public BlendOp As Byte
    Public BlendFlags As Byte
    Public SourceConstantAlpha As Byte
    Public AlphaFormat As Byte
  End Structure

  Public Const ULW_COLORKEY As Int32 = &H1
  Public Const ULW_ALPHA As Int32 = &H2
  Public Const ULW_OPAQUE As Int32 = &H4

  Public Const AC_SRC_OVER As Byte = &H0
  Public Const AC_SRC_ALPHA As Byte = &H1

  <DllImport("user32.dll")> _
  Public Shared Function GetDesktopWindow() As IntPtr
    ' Only the return value is important, the function has no parameters.
    ' Leave them empty.
  End Function

  ''' <summary>
  ''' The Point and Size arguments are passed ByRef because the native function takes pointers to
  ''' them.
  ''' </summary>
  <DllImport("user32.dll")> _
    Public Shared Function UpdateLayeredWindow( _
       ByVal hwnd As IntPtr, _
       ByVal hdcDst As IntPtr, _
       ByRef pptDst As Point, _
       ByRef psize As Size, _
       ByVal hdcSrc As IntPtr, _
       ByRef pprSrc As Point, _
       ByVal crKey As Int32, _
       ByRef pblend As BLENDFUNCTION, _
       ByVal dwFlags As Int32) As Boolean
  End Function

  <DllImport("User32.dll")> _
  Public Shared Function GetDC(ByVal hWnd As IntPtr) As IntPtr
  End Function

  <DllImport("User32.dll")> _
  Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
  End Function

  <DllImport("gdi32.dll")> _
  Public Shared Function CreateCompatibleDC(ByVal hDC As IntPtr) As IntPtr
  End Function

  <DllImport("gdi32.dll")> _
  Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
  End Function

  <DllImport("gdi32.dll")> _
  Public Shared Function SelectObject(ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
  End Function

  <DllImport("gdi32.dll")> _
  Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
  End Function

#End Region

  ''' <summary>
  ''' These events hide the Form events of the same names, so listeners get only what this class
  ''' raises.
  ''' </summary>
  Public Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)
  Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
  Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
  Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
  Public Event MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
  Public Event VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)

  Sub New()
    MyBase.new()

    InitializeComponent()

    ' Created after InitializeComponent so it matches the designed size, and so the first Refresh
    ' has a bitmap to dispose.
    _renderingBitmap = New Bitmap(Me.Width, Me.Height)
  End Sub

  ''' <summary>
  ''' Relative to the owner's client origin: with the origin at (100,50), setting (10,20) places the
  ''' window at screen (110,70), and reading it gives (10,20) again.
  ''' </summary>
  Public Shadows Property Location() As Point
    Get
      Return New Point(MyBase.Location.X - _ownerLocation.X, MyBase.Location.Y - _ownerLocation.Y)
    End Get
    Set(ByVal value As Point)
      MyBase.Location = New Point(value.X + _ownerLocation.X, value.Y + _ownerLocation.Y)
    End Set
  End Property

  Shadows Property Owner() As Control
    Get
      Return _owner
    End Get
    Set(ByVal value As Control)
      ' Assigning the same owner again does nothing, so no handlers are added twice.
      If Not _owner Is value Then
        If Not _owner Is Nothing Then
          RemoveHandler _owner.LocationChanged, New EventHandler(AddressOf owner_LocationChanged)
          RemoveHandler _owner.VisibleChanged, New EventHandler(AddressOf owner_VisibleChanged)
        End If

        _owner = value
        _ownerLocation = value.PointToScreen(Point.Empty)

        AddHandler _owner.LocationChanged, New EventHandler(AddressOf owner_LocationChanged)
        AddHandler _owner.VisibleChanged, New EventHandler(AddressOf owner_VisibleChanged)

        ' Handlers on the previous top-level form are detached before the form owner is replaced.
        If Not MyBase.Owner Is Nothing Then
          RemoveHandler MyBase.Owner.LocationChanged, New EventHandler(AddressOf owner_LocationChanged)
          RemoveHandler MyBase.Owner.Resize, New EventHandler(AddressOf owner_Resize)
          RemoveHandler MyBase.Owner.MouseWheel, New MouseEventHandler(AddressOf owner_MouseWheel)
        End If
        ' The form is owned by the control's top-level form, which keeps it above that form. That
        ' form's moves are also routed to owner_LocationChanged, because moving it moves the
        ' control on screen without raising the control's own LocationChanged.
        MyBase.Owner = value.TopLevelControl

        AddHandler MyBase.Owner.LocationChanged, New EventHandler(AddressOf owner_LocationChanged)
        AddHandler MyBase.Owner.Resize, New EventHandler(AddressOf owner_Resize)
        AddHandler MyBase.Owner.MouseWheel, New MouseEventHandler(AddressOf owner_MouseWheel)
      End If
    End Set
  End Property

  Public Shadows Property Visible() As Boolean
    Get
      Return _visible
    End Get
    Set(ByVal value As Boolean)
      ' Only a real change shows or hides, refreshes and raises VisibleChanged.
      If Not _visible = value Then
        _visible = value

        If _visible Then
          ' The position from before Show is put back, so showing does not move the window.
          Dim tmpLocation As Point = MyBase.Location
          MyBase.Show()
          MyBase.Location = tmpLocation
        Else
          MyBase.Hide()
        End If

        ' When hidden, Refresh skips painting and pushes a fully transparent frame.
        Refresh()

        RaiseEvent VisibleChanged(Me, New EventArgs)
      End If
    End Set
  End Property

  Overloads Sub Show()
    Visible = True
  End Sub

  ''' <summary>
  ''' Sets the flag only: the window is not shown or refreshed, and no event is raised.
  ''' </summary>
  Shadows Sub ShowInternal()
    _visible = True
  End Sub

  Overloads Sub Show(ByVal owner As Control)
    ' The owner is set first, so the window is placed relative to it before it is shown.
    Me.Owner = owner
    Me.Visible = True
  End Sub

  Overloads Sub Hide()
    Me.Visible = False
  End Sub

  Overloads Sub Refresh()
    ' A zero-sized Bitmap cannot be created, so there is nothing to render.
    If Me.Width = 0 Or Me.Height = 0 Then
      Exit Sub
    End If

    Dim screenDC As IntPtr = GetDC(IntPtr.Zero)
    Dim memDC As IntPtr = CreateCompatibleDC(screenDC)
    Dim hBitmap As IntPtr = IntPtr.Zero
    Dim oldBitmap As IntPtr = IntPtr.Zero

    Try
      Dim blend As New BLENDFUNCTION
      blend.BlendOp = AC_SRC_OVER
      blend.BlendFlags = 0
      blend.SourceConstantAlpha = 255
      blend.AlphaFormat = AC_SRC_ALPHA


      _renderingBitmap.Dispose()

      ' The bitmap is rebuilt on each call, so a change in the form's size is picked up.
      _renderingBitmap = New Bitmap(Me.Width, Me.Height)

      If _visible Then
        Using g As Graphics = Graphics.FromImage(_renderingBitmap)
          g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
          g.InterpolationMode = InterpolationMode.NearestNeighbor
          g.PixelOffsetMode = PixelOffsetMode.HighQuality
          g.SmoothingMode = SmoothingMode.HighQuality

          ' OnPaintBackground only clears, so any pixel OnPaint leaves untouched stays transparent.
          OnPaintBackground(New PaintEventArgs(g, Me.ClientRectangle))
          OnPaint(New PaintEventArgs(g, Me.ClientRectangle))
        End Using
      End If

      ' The GDI bitmap's background has alpha 0 and goes into a memory DC, which is the source
      ' UpdateLayeredWindow blends from.
      hBitmap = _renderingBitmap.GetHbitmap(Color.FromArgb(0))
      oldBitmap = SelectObject(memDC, hBitmap)

      ' Owner here is this class's property, so nothing is pushed until an owner control has been
      ' assigned.
      If Not Me.Owner Is Nothing Then
        Dim tmpLocation As Point = MyBase.Location
        ' The window's own screen position is passed back as the destination, so only the content
        ' changes, not the position.
        ' Where layered windows are not available (under Mono), the window paints through OnPaint.
        If Not UpdateLayeredWindow(Me.Handle, screenDC, tmpLocation, _renderingBitmap.Size, memDC, Point.Empty, 0, blend, ULW_ALPHA) Then MyBase.Invalidate()
        MyBase.Location = tmpLocation
      End If
    Catch ex As Exception
    Finally
      ReleaseDC(IntPtr.Zero, screenDC)
      ' The original bitmap is selected back into the DC before the GDI bitmap is deleted, since a
      ' bitmap still selected into a DC is not freed.
      If hBitmap <> IntPtr.Zero Then
        SelectObject(memDC, oldBitmap)
        DeleteObject(hBitmap)
      End If
      DeleteDC(memDC)
    End Try
  End Sub

  ''' <summary>
  ''' Draws the last rendered frame at loc; it does not paint anew, so it shows the state as of the
  ''' last Refresh.
  ''' </summary>
  Public Sub DrawToBitmap(ByRef bmp As Bitmap, ByVal loc As Point)
    If _renderingBitmap IsNot Nothing Then
      Using g As Graphics = Graphics.FromImage(bmp)
        g.DrawImage(_renderingBitmap, loc)
      End Using
    End If
  End Sub

  Public Overloads Sub BringToFront()
    MyBase.BringToFront()
    ' Raises GotFocus so listeners learn that this window came to the front, even when a click
    ' does it from WndProc.
    RaiseEvent GotFocus(Me, New EventArgs)
  End Sub

  Private Sub owner_LocationChanged(ByVal sender As Object, ByVal e As EventArgs)
    Dim ownerLoc As Point = Owner.PointToScreen(Point.Empty)

    ' Moves the window by the owner's shift. The getter still uses the old origin: old (100,50),
    ' new (130,60), window at (110,70). That gives (10,20)+(30,10)=(40,30), which the setter
    ' places at (140,80). The cache must be updated only after this line.
    Location = New Point(Location.X + ownerLoc.X - _ownerLocation.X, Location.Y + ownerLoc.Y - _ownerLocation.Y)
    _ownerLocation = ownerLoc
  End Sub

  Private Sub owner_Resize(ByVal sender As Object, ByVal e As EventArgs)
    ' On minimize, the current Visible is saved and the window is hidden; the next resize after
    ' that starts the timer to restore it.
    If (MyBase.Owner.WindowState = FormWindowState.Minimized) Then
      _stateRestore = True
      _visibleRestore = Visible
      Visible = False
    ElseIf _stateRestore Then
      _stateRestore = False
      _timerRestore.Interval = 250
      _timerRestore.Start()
    End If
  End Sub

  ''' <summary>
  ''' The window is hidden with its owner control (a hidden panel) and shown again as it was, so
  ''' Visible keeps the user's choice.
  ''' </summary>
  Private Sub owner_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
    If Not _owner.Visible Then
      MyBase.Hide()
    ElseIf _visible Then
      Dim tmpLocation As Point = MyBase.Location
      MyBase.Show()
      MyBase.Location = tmpLocation
    End If
  End Sub

  Private Sub _timerRestore_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timerRestore.Tick
    ' Stopped at once so the restore happens only once per minimize.
    _timerRestore.Stop()

    Me.Visible = _visibleRestore
  End Sub

  Private Sub owner_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
    ' Bounds are in screen coordinates and are converted to the top-level form's client
    ' coordinates, where the wheel position is given.
    If MyBase.Owner.RectangleToClient(Me.Bounds).Contains(e.Location) Then
      BringToFront()
      RaiseEvent MouseWheel(Me, e)
    End If
  End Sub

  ''' <summary>
  ''' Where the wheel reaches the form itself (under Mono, the window under the pointer gets it), it
  ''' is handed on as the owner's wheel would be.
  ''' </summary>
  Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
    MyBase.OnMouseWheel(e)
    RaiseEvent MouseWheel(Me, e)
  End Sub

  Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    ' Only clears: a layered frame stays transparent where OnPaint draws nothing, and a window
    ' painted through OnPaint (under Mono) loses the previous frame.
    e.Graphics.Clear(Color.Transparent)
  End Sub

  Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
    Get
      Const WS_CHILD As Integer = &H40000000
      Const WS_EX_LAYERED As Integer = &H80000

      Dim cp As CreateParams = MyBase.CreateParams
      ' Without a desktop window handle (under Mono), a child of no window would be parked
      ' hidden: it stays top-level.
      cp.Style = cp.Style Or If(GetDesktopWindow() = IntPtr.Zero, 0, WS_CHILD)
      ' WS_EX_LAYERED lets UpdateLayeredWindow supply the window's pixels and alpha.
      cp.ExStyle = cp.ExStyle Or WS_EX_LAYERED
      cp.Parent = GetDesktopWindow()
      Return cp
    End Get
  End Property

  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    Const WM_MOUSEMOVE As Integer = &H200
    Const WM_LBUTTONDOWN As Integer = &H201
    Const WM_LBUTTONUP As Integer = &H202
    Const WM_RBUTTONDOWN As Integer = &H204


    Select Case m.Msg
      Case WM_MOUSEMOVE
        ' lParam carries the client x in its low word and y in its high word, and the Point(Int32)
        ' constructor splits them the same way.
        Dim pt As New Point(m.LParam.ToInt32)
        ' Wheel delta and click count are always 0 in these synthesized arguments.
        RaiseEvent MouseMove(Me, New MouseEventArgs(Control.MouseButtons, 0, pt.X, pt.Y, 0))
      Case WM_LBUTTONDOWN
        BringToFront()
        Dim pt As New Point(m.LParam.ToInt32)
        RaiseEvent MouseDown(Me, New MouseEventArgs(Control.MouseButtons, 0, pt.X, pt.Y, 0))
      Case WM_LBUTTONUP
        Dim pt As New Point(m.LParam.ToInt32)
        RaiseEvent MouseUp(Me, New MouseEventArgs(Control.MouseButtons, 0, pt.X, pt.Y, 0))
      Case WM_RBUTTONDOWN
        ' A right press only brings the window to the front; no mouse event is raised for it.
        BringToFront()
    End Select

    ' Every message still goes to the base handler, so normal processing goes on after the events.
    MyBase.WndProc(m)
  End Sub

End Class
