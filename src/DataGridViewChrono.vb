' Shows chronometer lap results in a grid. Assigning Results rebuilds the columns and adds one row
' per lap with formatted times and ratios to the best lap. It also highlights the best lap and
' best partial cells and selects the best lap's row. Painting draws a rounded background under
' every row and an outline around selected rows. Painting a selected row sets SelectedLap from
' that row's lap-number cell, which raises SelectedLapChanged with that lap's timestamps. Option
' Compare Text makes the string "<" tests in the sort handler use text comparison.
Option Compare Text

Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Linq

Public Class DataGridViewChrono
    Inherits DataGridViewFlickerLess
    ''' <summary>
    ''' These localized names are both the headers and the keys that the Results setter and
    ''' RowPostPaint pass to Columns(...). A 1-based index is appended to PARTIAL_TIME for each
    ''' partial column.
    ''' </summary>
    Private LAP As String = ResourceManager.GetText("chrono", "column_lap_name")
    Private LAP_TYPE As String = ResourceManager.GetText("chrono", "column_lap_type_name")
    Private TIME_REFERENCE As String = ResourceManager.GetText("chrono", "column_time_reference_name")
    Private TIME_FROM_BEGINING As String = ResourceManager.GetText("chrono", "column_time_from_begining_name")
    Private TIME_LAP As String = ResourceManager.GetText("chrono", "column_time_lap_name")
    Private PARTIAL_TIME As String = ResourceManager.GetText("chrono", "column_intermediate_time_name")

    ''' <summary>
    ''' Cell texts written by the Results setter. ReferenceCell tests a value against REFERENCE_LAP
    ''' with Is, so it compares object references.
    ''' </summary>
    Private REFERENCE_LAP As String = ResourceManager.GetText("chrono", "cell_reference_lap_text")
    Private LAP_COMPLETED As String = ResourceManager.GetText("chrono", "cell_lap_completed_text")
    Private LAP_NOT_COMPLETED As String = ResourceManager.GetText("chrono", "cell_lap_uncompleted_text")

    ''' <summary>
    ''' ARGB values passed to Color.FromArgb for the best lap cell and the best partial cells.
    ''' </summary>
    Private Const BEST_LAP_COLOR As Integer = &HFFCDFFCC
    Private Const BEST_PARTIAL_COLOR As Integer = &HFFFFF9A8

    ''' <summary>
    ''' Raised only from the SelectedLap setter, with the chosen lap's start and end timestamps.
    ''' </summary>
    Public Event SelectedLapChanged(ByVal sender As Object, ByVal startTimestamp As UInt32, ByVal endTimestamp As UInt32)
    ''' <summary>
    ''' -1 means no lap is selected, and Clear resets it to this.
    ''' </summary>
    Private _selectedLap As Integer = -1
    Private _results As ChronoResults = Nothing

    Public Sub New()
        InitializeComponent()
        Clear()
    End Sub

    Public Property SelectedLap As Integer
        Get
            Return _selectedLap
        End Get
        Private Set(ByVal value As Integer)
            ' Because repainting the same selected row writes the same value, the event is not
            ' raised again.
            If _selectedLap = value Then Exit Property
            _selectedLap = value
            ' The new index is stored even when no event follows, for example -1 from Clear or an
            ' index past the last lap.
            If Me.Results Is Nothing Then Exit Property
            If (value >= 0) Then
                If (value <= Me.Results.LapResults.Count - 1) Then
                    RaiseEvent SelectedLapChanged(Me, Me.Results.LapResults(value).StartTimestamp, Me.Results.LapResults(value).EndTimestamp)
                End If
            End If
        End Set
    End Property

    Public Property Results As ChronoResults
        Get
            Return _results
        End Get
        Set(value As ChronoResults)
            ' The field is stored before Clear runs. Clear's SelectedLap = -1 then fails the value
            ' >= 0 test and raises nothing.
            _results = value
            Try
                Clear()
                If Me.Results Is Nothing Then Return
                ' With no laps the grid is left with no columns at all.
                If Me.Results.LapResults.Count = 0 Then Return

                ' The number of partial columns comes from the first lap's PartialTime count.
                CreateColumns(Me.Results.LapResults(0).PartialTime.Count)

                Dim bestLap As ChronoBestTime = Me.Results.GetBestLap()
                Dim bestPartials As ChronoBestTime() = Me.Results.GetBestPartial()

                Dim lapNumber As Integer = 1
                For Each lapResult As ChronoLapResults In Me.Results.LapResults
                    Dim row As New List(Of String)
                    row.Add(lapNumber.ToString())

                    ' UInteger.MaxValue marks a lap that was not completed.
                    If lapResult.Time = UInteger.MaxValue Then
                        row.Add(LAP_NOT_COMPLETED)
                    Else
                        row.Add(LAP_COMPLETED)
                    End If

                    ' Zero and UInteger.MaxValue both produce an empty cell in the time columns.
                    If lapResult.Time = 0 Or lapResult.Time = UInteger.MaxValue Then
                        row.Add(String.Empty)
                    Else
                        ' With a lap of 61000 ms and a best of 60000 ms the ratio is about 1.0167,
                        ' which shows as 101.67%. An exact 1 shows the reference text instead.
                        Dim ratio As Double = CDbl(lapResult.Time) / CDbl(bestLap.Time)
                        If ratio = 1 Then
                            row.Add(REFERENCE_LAP)
                        Else
                            row.Add(String.Format("{0:0.00%}", ratio))
                        End If
                    End If

                    If lapResult.TimeFromBeginning = 0 Or lapResult.TimeFromBeginning = UInteger.MaxValue Then
                        row.Add(String.Empty)
                    Else
                        row.Add(FormatTimeSpan(TimeSpan.FromMilliseconds(CDbl(lapResult.TimeFromBeginning))))
                    End If

                    If lapResult.Time = 0 Or lapResult.Time = UInteger.MaxValue Then
                        row.Add(String.Empty)
                    Else
                        row.Add(FormatTimeSpan(TimeSpan.FromMilliseconds(CDbl(lapResult.Time))))
                    End If

                    For Each [Partial] As UInteger In lapResult.PartialTime
                        If [Partial] = 0 Or [Partial] = UInteger.MaxValue Then
                            row.Add(String.Empty)
                        Else
                            row.Add(FormatTimeSpan(TimeSpan.FromMilliseconds(CDbl([Partial]))))
                        End If
                    Next
                    ' The cell order must match CreateColumns: lap, type, reference, time from
                    ' beginning, lap time, then the partials.
                    Me.Rows.Add(row.ToArray())
                    lapNumber += 1
                Next

                ' On met en évidence le meilleur tour
                If bestLap.LapNum <> -1 Then
                    ' LapNum is a zero-based row index, so row 0 holds lap 1. A value of -1 means
                    ' there is no best lap.
                    Me.Rows(bestLap.LapNum).Cells(Me.Columns(TIME_LAP).Index).Style.BackColor = Color.FromArgb(BEST_LAP_COLOR)
                    ' Selecting the row does not set SelectedLap here. RowPostPaint picks it up
                    ' when the row is painted. Mono keeps the first row selected beside it.
                    Me.ClearSelection()
                    Me.Rows(bestLap.LapNum).Selected = True
                    ' Scrolls so the best lap's row is the first one displayed.
                    Me.FirstDisplayedScrollingRowIndex = bestLap.LapNum
                End If

                ' Entry i of bestPartials maps to the column named PARTIAL_TIME & (i + 1).
                For iBestPartial As Integer = 0 To (bestPartials.Count - 1)
                    If bestPartials(iBestPartial).LapNum <> -1 Then
                        Me.Rows(bestPartials(iBestPartial).LapNum).Cells(Me.Columns(PARTIAL_TIME & (iBestPartial + 1).ToString).Index).Style.BackColor = Color.FromArgb(BEST_PARTIAL_COLOR)
                    End If
                Next
                ' A single partial is hidden.
                If Me.Results.LapResults(0).PartialTime.Count = 1 Then
                    Me.Columns(PARTIAL_TIME & "1").Visible = False
                End If

            Catch ex As Exception
                ' On any exception the grid keeps whatever columns and rows were already added.
                Trace.WriteLine("Results Exception: " & ex.Message)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Builds five fixed columns followed by partialCount partial columns. The lap column sizes to
    ''' its cells, and the others share the remaining width through equal FillWeight. Exceptions are
    ''' ignored here.
    ''' </summary>
    Private Sub CreateColumns(ByVal partialCount As Integer)
        Try
            Columns.Clear()
            Dim col As New DataGridViewTextBoxColumn
            col.Name = LAP
            col.HeaderCell.Value = col.Name
            col.MinimumWidth = 60
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            col.FillWeight = 5.0F
            Columns.Add(col)

            col = New DataGridViewTextBoxColumn
            col.Name = LAP_TYPE
            col.HeaderCell.Value = col.Name
            col.MinimumWidth = 100
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.FillWeight = 20.0F
            Columns.Add(col)

            col = New DataGridViewTextBoxColumn
            col.Name = TIME_REFERENCE
            col.HeaderCell.Value = col.Name
            col.MinimumWidth = 100
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.FillWeight = 20.0F
            Columns.Add(col)

            col = New DataGridViewTextBoxColumn
            col.Name = TIME_FROM_BEGINING
            col.HeaderCell.Value = col.Name
            col.MinimumWidth = 110
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.FillWeight = 20.0F
            Columns.Add(col)

            col = New DataGridViewTextBoxColumn
            col.Name = TIME_LAP
            col.HeaderCell.Value = col.Name
            col.MinimumWidth = 100
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            col.FillWeight = 20.0F
            Columns.Add(col)

            For iPartial As Integer = 0 To (partialCount - 1)
                col = New DataGridViewTextBoxColumn
                ' Produces names such as PARTIAL_TIME & "1". The Results setter looks these names
                ' up to colour and hide cells.
                col.Name = PARTIAL_TIME & (iPartial + 1).ToString
                col.HeaderCell.Value = col.Name
                col.MinimumWidth = 100
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                col.FillWeight = 20.0F
                Columns.Add(col)
            Next
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' 3725000 ms becomes "1:02:05.00" and 65430 ms becomes "01:05.43". The trailing field is
    ''' hundredths of a second.
    ''' </summary>
    Private Shared Function FormatTimeSpan(ByVal span As TimeSpan) As String
        ' TotalHours is truncated, so 1 h 59 min gives 1. The hours field has no upper limit
        ' because Hours would wrap at days.
        Dim hours As Integer = CInt(Math.Truncate(span.TotalHours))
        If hours > 0 Then
            ' Integer division by 10 drops the last millisecond digit instead of rounding, so 999
            ' ms shows as .99.
            Return String.Format("{0}:{1:00}:{2:00}.{3:00}", hours, span.Minutes, span.Seconds, span.Milliseconds \ 10)
        Else
            Return String.Format("{0:00}:{1:00}.{2:00}", span.Minutes, span.Seconds, span.Milliseconds \ 10)
        End If
    End Function

    ''' <summary>
    ''' Adds the height of all rows, because DataGridViewElementStates.None filters nothing. It also
    ''' adds the header and a horizontal scrollbar, giving the height that shows every row without
    ''' vertical scrolling.
    ''' </summary>
    Public Function GetFullHeight() As Integer
        Dim height As Integer = Me.Rows.GetRowsHeight(DataGridViewElementStates.None)
        height += Me.ColumnHeadersHeight
        height += SystemInformation.HorizontalScrollBarHeight
        Return height
    End Function

    ''' <summary>
    ''' Also used by the constructor and the Results setter before a rebuild.
    ''' </summary>
    Public Sub Clear()
        Me.Rows.Clear()
        Me.Columns.Clear()
        SelectedLap = -1
    End Sub

    ''' <summary>
    ''' Turns an empty-string cell into "9999999". Because "9" sorts after the leading "0" or digit
    ''' of real values, empty cells go last in ascending order.
    ''' </summary>
    Private Function EmptyCell(ByVal cellvalue As Object) As Object

        If cellvalue Is String.Empty Then
            Return "9999999"
        Else
            Return cellvalue
        End If
    End Function

    Private Function TimeCell(ByVal cellvalue As Object) As Object

        ' Zeros on the left give every time the same length, so "1:02:05.00" sorts after
        ' "59:00.00". An empty cell keeps the "9999999" that sorts it last.
        If cellvalue Is String.Empty Then Return EmptyCell(cellvalue)
        ' "59:00.00" becomes "0000059:00.00" and "1:02:05.00" becomes "0001:02:05.00". At the
        ' fourth character '0' < '1', so the hour-plus time sorts later.
        Return CStr(cellvalue).PadLeft(13, "0"c)
    End Function

    ''' <summary>
    ''' The reference lap's text becomes "0,0" so that it compares as text against the formatted
    ''' percentages. Empty cells become "9999999" first.
    ''' </summary>
    Public Function ReferenceCell(ByVal cellvalue As Object) As Object

        cellvalue = EmptyCell(cellvalue)
        If cellvalue Is REFERENCE_LAP Then
            Return "0,0"
        Else
            Return cellvalue
        End If
    End Function

    Private Sub Me_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles Me.CellFormatting
        ' Keeping the normal colours while selected means selection shows only through the outline
        ' drawn in RowPostPaint. The lap-number column gets a transparent selection background.
        e.CellStyle.SelectionBackColor = If(e.ColumnIndex = 0, Color.Transparent, e.CellStyle.BackColor)
        e.CellStyle.SelectionForeColor = e.CellStyle.ForeColor
    End Sub

    Private Sub Me_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
    End Sub

    ''' <summary>
    ''' Outlines each selected row over its cells and derives SelectedLap from the row being
    ''' painted.
    ''' </summary>
    Private Sub Me_RowPostPaint(sender As Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles Me.RowPostPaint
        If Me.Rows(e.RowIndex).Selected Then
            ' Offsetting by HorizontalScrollingOffset keeps the outline aligned with the columns
            ' while scrolled sideways. The width is summed here: Mono's GetColumnsWidth gives 0.
            Dim rowRect As Rectangle = New Rectangle(-Me.HorizontalScrollingOffset + 1,
                                                     e.RowBounds.Top,
                                                     Me.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Sum(Function(c) c.Width) - 1,
                                                     e.RowBounds.Height - 1)
            ' Fixed RGB outline colour.
            Using pen As New Pen(Color.FromArgb(124, 162, 206))
                e.Graphics.DrawRoundedRectangle(pen, rowRect, 2)
            End Using
            If Not Me.Results Is Nothing Then
                If e.RowIndex < Me.Results.LapResults.Count Then
                    Try
                        ' The lap number is read from the cell, not taken from e.RowIndex, so the
                        ' right lap is still found after sorting reorders rows. The number is
                        ' 1-based, hence the - 1.
                        Me.SelectedLap = CInt(Me.Rows(e.RowIndex).Cells(Me.Columns(LAP).Index).Value) - 1
                    Catch ex As Exception
                        Trace.WriteLine("Me_RowPostPaint: " & ex.Message)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both row rectangles depend on HorizontalScrollingOffset. A horizontal scroll therefore
    ''' repaints the whole grid right away so the backgrounds and outline follow the columns.
    ''' </summary>
    Private Sub Me_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Me.Scroll
        Try
            If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
                Me.Invalidate()
                Me.Update()
            End If
        Catch ex As Exception
            Trace.WriteLine("Me_Scroll: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Paints every row's background: white first, then a light rounded fill over the same
    ''' rectangle that RowPostPaint outlines.
    ''' </summary>
    Private Sub DataGridViewChrono_RowPrePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs) Handles Me.RowPrePaint
        Dim rowRect As Rectangle = New Rectangle(-Me.HorizontalScrollingOffset + 1,
                                                  e.RowBounds.Top,
                                                  Me.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Sum(Function(c) c.Width) - 1,
                                                   e.RowBounds.Height - 1)
        e.Graphics.FillRectangle(Brushes.White, rowRect)
        Using rowBrush As New SolidBrush(Color.FromArgb(210, 230, 253))
            e.Graphics.FillRoundedRectangle(rowBrush, rowRect, 2)
        End Using
    End Sub


    ''' <summary>
    ''' Sets SortResult to -1 or 1 only, so equal values compare as 1.
    ''' </summary>
    Private Sub Me_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles Me.SortCompare
        Try
            Select Case e.Column.Index
                Case 0
                    ' Lap numbers are compared as integers, so 10 sorts after 9 rather than after
                    ' 1 as text would.
                    e.SortResult = If(CInt(e.CellValue1) < CInt(e.CellValue2), -1, 1)
                    e.Handled = True
                ' Handled stays False, so the grid's default comparison orders the lap type
                ' column.
                Case 1 'Ignore
                Case 2
                    ' Reference column: the ratio strings are compared after ReferenceCell
                    ' mapping.
                    e.SortResult = If(CStr(ReferenceCell(e.CellValue1)) < CStr(ReferenceCell(e.CellValue2)), -1, 1)
                    e.Handled = True
                Case 3
                    ' Times are compared as text. Fixed two-digit fields make mm:ss.cc values sort
                    ' in time order, and TimeCell pads an hour-plus time to sort after them.
                    e.SortResult = If(CStr(TimeCell(e.CellValue1)) < CStr(TimeCell(e.CellValue2)), -1, 1)
                    e.Handled = True
                ' The lap time column uses the same padded text comparison as the time from
                ' beginning.
                Case 4
                    e.SortResult = If(CStr(TimeCell(e.CellValue1)) < CStr(TimeCell(e.CellValue2)), -1, 1)
                    e.Handled = True
                ' Every partial time column also sorts by padded text.
                Case Else
                    e.SortResult = If(CStr(TimeCell(e.CellValue1)) < CStr(TimeCell(e.CellValue2)), -1, 1)
                    e.Handled = True
            End Select
        Catch ex As Exception
            Trace.WriteLine("Me_SortCompare: " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Grid base class that sets double-buffered painting styles and sends native messages to its own
''' window handle, choosing the path by Windows version.
''' </summary>
Public Class DataGridViewFlickerLess
	Inherits DataGridView
	Private Const TV_FIRST As Int32 = &H1100
	Private Const TVM_SETBKCOLOR As Int32 = TV_FIRST + 29
	Private Const TVM_SETEXTENDEDSTYLE As Int32 = TV_FIRST + 44
	Private Const TVS_EX_DOUBLEBUFFER As Int32 = 4

	Protected Overrides Sub CreateHandle()
		MyBase.CreateHandle()
	End Sub

	Public Sub New()
		' Dont Allow Win32 to draw the background
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
		' Dont Force Win32 to draw background in XP as it dont responce when this property is set
		If Not NativeInterop.IsWinVista Then
			' UserPaint is set only when IsWinVista is False, and it switches OnPaint to its
			' WM_PRINTCLIENT path.
			Me.SetStyle(ControlStyles.UserPaint, True)
		End If
	End Sub

	''' <summary>
	''' The message is sent only when DoubleBuffered is True. Otherwise Style stays 0 and nothing is
	''' sent.
	''' </summary>
	Private Sub UpdateExtendedStyles()
		Dim Style As Int32 = 0
		If Me.DoubleBuffered Then Style = Style Or TVS_EX_DOUBLEBUFFER
		If (Style <> 0) Then NativeInterop.SendMessage(Me.Handle, TVM_SETEXTENDEDSTYLE, CType(TVS_EX_DOUBLEBUFFER, IntPtr), CType(Style, IntPtr))
	End Sub

	''' <summary>
	''' Sends the extended style, and when IsWinXP is False also the background colour. Both need a
	''' window handle, so they run after the base creates it.
	''' </summary>
	Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
		MyBase.OnHandleCreated(e)
		UpdateExtendedStyles()
		If Not NativeInterop.IsWinXP Then
			NativeInterop.SendMessage(Me.Handle, TVM_SETBKCOLOR, IntPtr.Zero, CType(ColorTranslator.ToWin32(BackColor), IntPtr))
		End If
	End Sub

	' The control draws its own background in Windows XP, so we simply pass the WM_PRINTCLIENT
	' message to the control so that it is drawn the theme standard (Vista). This step will make
	' a big difference in the Windows XP look and feel.
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		' The native client drawing goes into the paint Graphics' device context before the base
		' grid paints on top.
		If GetStyle(ControlStyles.UserPaint) Then
			Dim Message As Message = New Message()
			Message.HWnd = Handle
			Message.Msg = NativeInterop.WM_PRINTCLIENT
			' The HDC from GetHdc must be released before the Graphics is used again, so
			' ReleaseHdc runs before MyBase.OnPaint.
			Message.WParam = e.Graphics.GetHdc()
			Message.LParam = CType(NativeInterop.PRF_CLIENT, IntPtr)
			Me.DefWndProc(Message)
			e.Graphics.ReleaseHdc(Message.WParam)
		End If
		MyBase.OnPaint(e)
	End Sub

	''' <summary>
	''' P/Invoke wrapper for user32 SendMessage, plus OS version checks.
	''' </summary>
	Public Class NativeInterop
		<DllImport("user32.dll")> Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
		End Function
		Public Const WM_PRINTCLIENT As Int32 = &H318
		Public Const PRF_CLIENT As Int32 = 4

		Public Shared ReadOnly Property IsWinXP() As Boolean
			Get
				Dim OS As OperatingSystem = Environment.OSVersion
				' Returns True for Windows NT version 5.1 and for any major version above 5. For
				' example 6.0 gives True, 5.1 gives True and 5.0 gives False.
				If (OS.Platform <> PlatformID.Win32NT) OrElse ((OS.Version.Major <= 5) AndAlso (OS.Version.Major <> 5 OrElse OS.Version.Minor <> 1)) Then Return False
				Return True
			End Get
		End Property

		Public Shared ReadOnly Property IsWinVista() As Boolean
			Get
				Dim OS As OperatingSystem = Environment.OSVersion
				' Returns True for Windows NT major version 6 or higher.
				If (OS.Platform <> PlatformID.Win32NT) OrElse (OS.Version.Major < 6) Then Return False
				Return True
			End Get
		End Property
	End Class

End Class
