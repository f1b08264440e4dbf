' Shows the current lap and best lap, each as a number and a time, worked out from a ChronoResults
' at a given timestamp. Both the ChronoResults setter and SetTimestamp route into UpdateChrono.
' UpdateChrono scans the laps and writes display strings into fields; OnPaint only draws those
' strings in three columns. The constructor fixes the control's size from text measurements made
' with the same font size that OnPaint uses at the fixed height.
Option Compare Text

Imports System.ComponentModel

Public Class GaugeChrono

    Private Const OUTLINE_COLOR As Integer = &HCF202020

    ' Size
    Private Const GAUGE_HEIGHT As Integer = 74

    Private Const LAP_COUNT_MAX As Integer = 99
    ''' <summary>
    ''' 59:59.999 in milliseconds (3,599,999): elapsed times are capped here so the "mm:ss.ff"
    ''' output never wraps past one hour.
    ''' </summary>
    Private Const LAP_TIMESTAMP_MAX As Integer = 59 * 60 * 1000 + 59 * 1000 + 999

    ' Timestamp info
    Private _chronoResults As ChronoResults = Nothing
    ''' <summary>
    ''' Last timestamp applied; reused when ChronoResults is replaced so the display is recomputed
    ''' for the same moment.
    ''' </summary>
    Private _currentTimestamp As UInteger = 0

    ' Texts
    Private _currentLapText As String = "Current lap :"
    Private _currentLapNumber As String = "0"
    Private _currentLapTime As String = "00:00.00"
    Private _bestLapText As String = "Best lap :"
    Private _bestLapNumber As String = "0"
    Private _bestLapTime As String = "00:00.00"

    Public Sub New()
        InitializeComponent()

        ' At design time the labels keep their literal defaults and Reset is not called, so the
        ' number and time fields keep their initial text.
        If LicenseManager.UsageMode <> LicenseUsageMode.Designtime And Not DesignMode Then
            _currentLapText = ResourceManager.GetText("gauge", "current_lap")
            _bestLapText = ResourceManager.GetText("gauge", "best_lap")

            ' Reset datas
            Me.Reset()
        End If

        ' Width of text
        Dim measureFont As Font = New Font("Microsoft Sans Serif", 14.8, FontStyle.Regular)
        ' A screen Graphics lets text be measured before the control has its own window handle.
        Dim measureGraphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
        Dim sizeCurrent As SizeF = measureGraphics.MeasureString(_currentLapText, measureFont)
        Dim sizeBest As SizeF = measureGraphics.MeasureString(_bestLapText, measureFont)
        Dim textWidth As Single = Math.Max(sizeCurrent.Width, sizeBest.Width)

        ' Width of lap number
        Dim sizeLapNumber As SizeF = measureGraphics.MeasureString("00", measureFont)

        ' Width of lap time
        Dim sizeTime As SizeF = measureGraphics.MeasureString("00:00.00", measureFont)
        measureGraphics.Dispose()
        measureFont.Dispose()

        ' Gauge size
        Dim gaugeWidth As Integer = CInt(50.32F + textWidth + sizeLapNumber.Width + sizeTime.Width)
        ' Width = 50.32 plus the widest label, two digits (lap numbers are capped at 99) and
        ' "00:00.00"; 14.8 pt equals 0.2 × GAUGE_HEIGHT, the font size OnPaint uses.
        Me.Size = New Size(gaugeWidth, GAUGE_HEIGHT)
    End Sub

    Public Sub New(ByVal results As ChronoResults)
        Me.New()
        ' Chains to the parameterless constructor first, so sizing is finished before the setter
        ' runs UpdateChrono.
        Me.ChronoResults = results
    End Sub

    Public Property ChronoResults() As ChronoResults
        Get
            Return _chronoResults
        End Get
        Set(ByVal value As ChronoResults)
            _chronoResults = value
            ' Recomputes even when the timestamp is unchanged, because the laps themselves may
            ' differ.
            UpdateChrono(_currentTimestamp)
        End Set
    End Property

    Public Sub SetTimestamp(ByVal value As UInteger)
        ' Skips the lap scan and repaint when the same timestamp is set again.
        If _currentTimestamp = value Then Return
        _currentTimestamp = value
        UpdateChrono(_currentTimestamp)
    End Sub

    Public Sub Reset()
        Me.ResetCurrentLap()
        Me.ResetBestLap()
        ' Shows "-" with empty times for both rows; also used by UpdateChrono when there are no
        ' results or no laps.
        Me.Refresh()
    End Sub

    Private Sub UpdateChrono(ByVal timestamp As UInteger)
        Try
            If ChronoResults Is Nothing Then
                Reset()
                Return
            End If

            If Me.ChronoResults.LapResults.Count = 0 Then
                Reset()
                Return
            End If

            ' -1 means "not found". lapTimeSpan is only read when currentLap > 0, and every branch
            ' that sets currentLap assigns it too.
            Dim currentLap As Integer = -1
            Dim bestLap As Integer = -1
            Dim bestTimeSpan As TimeSpan = TimeSpan.MaxValue
            Dim lapTimeSpan As TimeSpan
            For lapNumber As Integer = 0 To (Me.ChronoResults.LapResults.Count - 1)
                ' Laps whose Time equals UInteger.MaxValue are skipped entirely.
                If Me.ChronoResults.LapResults(lapNumber).Time <> UInteger.MaxValue Then
                    ' The timestamp is past this lap's end, so the lap is finished. The current
                    ' lap becomes the next one (index + 2, one-based) and elapsed time counts from
                    ' this end. The scan continues, so a later lap can override.
                    If timestamp > Me.ChronoResults.LapResults(lapNumber).EndTimestamp Then
                        lapTimeSpan = TimeSpan.FromMilliseconds(Math.Min(timestamp - Me.ChronoResults.LapResults(lapNumber).EndTimestamp, LAP_TIMESTAMP_MAX))
                        currentLap = Math.Min(lapNumber + 2, LAP_COUNT_MAX)

                        ' If this lap is the best lap
                        If bestTimeSpan.Ticks > TimeSpan.FromMilliseconds(Me.ChronoResults.LapResults(lapNumber).Time).Ticks Then
                            bestTimeSpan = TimeSpan.FromMilliseconds(Math.Min(Me.ChronoResults.LapResults(lapNumber).Time, LAP_TIMESTAMP_MAX))
                            bestLap = Math.Min(lapNumber + 1, LAP_COUNT_MAX)
                        End If
                    ElseIf timestamp > Me.ChronoResults.LapResults(lapNumber).StartTimestamp Then
                        lapTimeSpan = TimeSpan.FromMilliseconds(Math.Min(timestamp - Me.ChronoResults.LapResults(lapNumber).StartTimestamp, LAP_TIMESTAMP_MAX))
                        currentLap = Math.Min(lapNumber + 1, LAP_COUNT_MAX)
                        ' Example: laps (start 0, end 60000, time 60000) and (60000, 118000,
                        ' 58000). At 130000 the result is current lap 3 at "00:12.00" and best lap
                        ' 2 at "00:58.00". At 90000 it is current lap 2 at "00:30.00" and best lap
                        ' 1.
                        Exit For
                    End If
                End If
            Next

            ' Current Lap
            If currentLap > 0 Then
                _currentLapNumber = Math.Min(currentLap, LAP_COUNT_MAX).ToString()
                ' The ticks become a DateTime so a custom format gives minutes, seconds and
                ' truncated hundredths, e.g. 12345 ms gives "00:12.34".
                _currentLapTime = (New DateTime(lapTimeSpan.Ticks)).ToString("mm:ss.ff")
            Else
                ResetCurrentLap()
            End If

            ' Best Lap
            If bestLap > 0 Then
                _bestLapNumber = Math.Min(bestLap, LAP_COUNT_MAX).ToString()
                _bestLapTime = (New DateTime(bestTimeSpan.Ticks)).ToString("mm:ss.ff")
            Else
                ResetBestLap()
            End If

            ' Refresh OSD
            Me.Refresh()
        Catch ex As Exception
            ' On any exception the fields keep their previous text and no repaint happens.
            Trace.WriteLine("GaugeChrono - UpdateChrono: " & ex.Message)
        End Try
    End Sub

    Private Sub ResetCurrentLap()
        _currentLapNumber = "-"
        _currentLapTime = ""
    End Sub

    Private Sub ResetBestLap()
        _bestLapNumber = "-"
        _bestLapTime = ""
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim fmtLeft As New StringFormat()
        fmtLeft.LineAlignment = StringAlignment.Center

        Dim outlineBrush As Brush = New SolidBrush(Color.FromArgb(OUTLINE_COLOR))

        Dim maxWidth As Single = 0

        ' 0.2 × Height; at the fixed height of 74 this gives the 14.8 pt used for sizing in the
        ' constructor.
        Dim fontUnit As Font = New Font("Microsoft Sans Serif", CSng(Me.Height * 0.2), FontStyle.Regular)
        maxWidth = Math.Max(maxWidth, e.Graphics.MeasureString(_currentLapText, fontUnit).Width)
        maxWidth = Math.Max(maxWidth, e.Graphics.MeasureString(_bestLapText, fontUnit).Width)

        fmtLeft.Alignment = StringAlignment.Far
        ' Layout, measured from the widest label: labels end at +0.15H, right-aligned lap numbers
        ' end at +0.64H, and times start at +0.88H. The current row sits at 30% of the height and
        ' the best row at 70%, each centred vertically.
        Dim locCurrentText As PointF = New PointF(maxWidth + (Me.Height * 0.15), Me.Height * 0.3)
        e.Graphics.DrawOutlinedString(_currentLapText, fontUnit, Brushes.White, outlineBrush, locCurrentText, fmtLeft)
        Dim locBestText As PointF = New PointF(maxWidth + (Me.Height * 0.15), Me.Height * 0.7)
        e.Graphics.DrawOutlinedString(_bestLapText, fontUnit, Brushes.Red, outlineBrush, locBestText, fmtLeft)

        fmtLeft.Alignment = StringAlignment.Far
        Dim locCurrentNumber As PointF = New PointF(maxWidth + (Me.Height * 0.64), Me.Height * 0.3)
        e.Graphics.DrawOutlinedString(_currentLapNumber, fontUnit, Brushes.White, outlineBrush, locCurrentNumber, fmtLeft)
        Dim locBestNumber As PointF = New PointF(maxWidth + (Me.Height * 0.64), Me.Height * 0.7)
        e.Graphics.DrawOutlinedString(_bestLapNumber, fontUnit, Brushes.Red, outlineBrush, locBestNumber, fmtLeft)

        fmtLeft.Alignment = StringAlignment.Near
        Dim locCurrentTime As PointF = New PointF(maxWidth + (Me.Height * 0.88), Me.Height * 0.3)
        e.Graphics.DrawOutlinedString(_currentLapTime, fontUnit, Brushes.White, outlineBrush, locCurrentTime, fmtLeft)
        Dim locBestTime As PointF = New PointF(maxWidth + (Me.Height * 0.88), Me.Height * 0.7)
        e.Graphics.DrawOutlinedString(_bestLapTime, fontUnit, Brushes.Red, outlineBrush, locBestTime, fmtLeft)

        ' Release what this paint made
        fmtLeft.Dispose()
        outlineBrush.Dispose()
        fontUnit.Dispose()

        MyBase.OnPaint(e)
    End Sub

End Class
