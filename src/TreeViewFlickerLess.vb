''' <summary>
''' Tree view drawn with double buffering. Shares NativeInterop with its sibling
''' DataGridViewFlickerLess.
''' </summary>
Public Class TreeViewFlickerLess
	Inherits TreeView
	Private Const TV_FIRST As Int32 = &H1100
	Private Const TVM_SETBKCOLOR As Int32 = TV_FIRST + 29
	Private Const TVM_SETEXTENDEDSTYLE As Int32 = TV_FIRST + 44
	Private Const TVS_EX_DOUBLEBUFFER As Int32 = 4

	Public Sub New()
		' Dont Allow Win32 to draw the background
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
		' Before Vista the control is user painted, and OnPaint has it print its client area.
		If Not DataGridViewFlickerLess.NativeInterop.IsWinVista Then
			Me.SetStyle(ControlStyles.UserPaint, True)
		End If
	End Sub

	Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
		MyBase.OnHandleCreated(e)
		' The native double buffer is asked for on every new handle.
		If Me.DoubleBuffered Then DataGridViewFlickerLess.NativeInterop.SendMessage(Me.Handle, TVM_SETEXTENDEDSTYLE, CType(TVS_EX_DOUBLEBUFFER, IntPtr), CType(TVS_EX_DOUBLEBUFFER, IntPtr))
		If Not DataGridViewFlickerLess.NativeInterop.IsWinXP Then
			DataGridViewFlickerLess.NativeInterop.SendMessage(Me.Handle, TVM_SETBKCOLOR, IntPtr.Zero, CType(ColorTranslator.ToWin32(BackColor), IntPtr))
		End If
	End Sub

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		If GetStyle(ControlStyles.UserPaint) Then
			Dim Message As Message = New Message()
			Message.HWnd = Handle
			Message.Msg = DataGridViewFlickerLess.NativeInterop.WM_PRINTCLIENT
			' The device context is released before MyBase.OnPaint draws with the same Graphics.
			Message.WParam = e.Graphics.GetHdc()
			Message.LParam = CType(DataGridViewFlickerLess.NativeInterop.PRF_CLIENT, IntPtr)
			Me.DefWndProc(Message)
			e.Graphics.ReleaseHdc(Message.WParam)
		End If
		MyBase.OnPaint(e)
	End Sub

End Class
