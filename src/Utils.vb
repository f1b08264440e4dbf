Option Compare Text

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Public Class Utils

#Region "PInvoke"

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function FindWindow(lpClassName As [String], lpWindowName As [String]) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function SendMessage(hWnd As IntPtr, Msg As UInt32, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("user32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Sub mouse_event(flags As UInt32, x As UInt32, y As UInt32, buttons As UInt32, extraInfo As UInt32)
    End Sub

#End Region

    Public Shared Function ExtractNumber(ByVal text As String) As Integer
        Try
            Dim _number As Integer
            Dim match As Match

            ' Return 0 instantly
            If (text Is Nothing) Then Return 0

            ' Extract first number of the string
            match = Regex.Match(text, "(\d+)")

            If (match Is Nothing) Then Return 0 ' Skip for no matches
            ' With no digits the match value is empty and fails to parse, so this also covers the
            ' no-match case. A digit run beyond Integer.MaxValue also gives 0.
            If (Not Integer.TryParse(match.Value, _number)) Then Return 0 ' Skip for fail parse
            Return _number
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' If the file path already exist, update the path
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <returns>Updated path, equal to the FilePath if the file path is valid</returns>
    ''' <remarks>Add (x) to the file name</remarks>
    Public Shared Function FileAutoRename(ByVal FilePath As String) As String
        Dim c As Integer = 1
        Dim DirectoryPath = Path.GetDirectoryName(FilePath)
        Dim NameWithoutExt = Path.GetFileNameWithoutExtension(FilePath)
        Dim Ext = Path.GetExtension(FilePath)

        ' Directories are checked too, so the name is not taken by a folder. The counter is always
        ' appended to the original name, giving "a(1).txt", then "a(2).txt", never "a(1)(2).txt".
        While File.Exists(FilePath) Or Directory.Exists(FilePath)
            FilePath = Path.Combine(DirectoryPath, NameWithoutExt & "(" & c.ToString & ")" & Ext)
            c = c + 1
        End While

        Return FilePath
    End Function

    Public Shared Function FileExists(ByVal FilePath As String) As Boolean
        Dim _files As String() = Directory.GetFiles(Path.GetDirectoryName(FilePath), Path.GetFileName(FilePath), SearchOption.TopDirectoryOnly)
        ' The array's Contains compares strings exactly, so the result depends on FilePath
        ' matching the form GetFiles returns.
        Return _files.Contains(FilePath)
    End Function

    Public Shared Function DirectoryExists(ByVal DirectoryPath As String) As Boolean
        Dim _files As String() = Directory.GetDirectories(Path.GetDirectoryName(DirectoryPath))
        Return _files.Contains(DirectoryPath)
    End Function

    Public Shared Function TimeStampToDateTime(ByVal TimeStamp As Integer) As DateTime
        Dim DateTime As DateTime
        DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc)
        ' Seconds since the Unix epoch in UTC, converted to local time.
        DateTime = DateTime.AddSeconds(TimeStamp).ToLocalTime()
        Return DateTime
    End Function

    Public Shared Function TimeStampsToTime(ByVal NextTimeStamp As UInteger, ByVal PreviousTimeStamp As UInteger) As UInteger
        If NextTimeStamp < PreviousTimeStamp Then
            ' Handles one wrap of the 32-bit counter, for example previous 4294967290 and next 5
            ' give 4294967295 - 4294967290 + 5 + 1 = 11.
            Return UInteger.MaxValue - PreviousTimeStamp + NextTimeStamp + 1
        End If
        Return NextTimeStamp - PreviousTimeStamp
    End Function

    ''' <summary>
    ''' Return a scaled bitmap.
    ''' </summary>
    ''' <param name="image">Bitmap to rescale.</param>
    ''' <param name="width">Value to scale the width of the bitmap to.</param>
    ''' <param name="height">Value to scale the height of the bitmap to.</param>
    Public Shared Function ResizeImage(ByVal image As Image, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim rect As New Rectangle(0, 0, width, height)
        Dim dstImage As Bitmap
        dstImage = New Bitmap(width, height)
        ' Copies the DPI so the result keeps the source's resolution metadata. The caller owns the
        ' returned bitmap.
        dstImage.SetResolution(image.HorizontalResolution, image.VerticalResolution)

        Using imageGraphics = Graphics.FromImage(dstImage)
            imageGraphics.CompositingMode = CompositingMode.SourceCopy
            imageGraphics.CompositingQuality = CompositingQuality.HighQuality
            imageGraphics.InterpolationMode = InterpolationMode.HighQualityBilinear
            imageGraphics.SmoothingMode = SmoothingMode.HighQuality
            imageGraphics.PixelOffsetMode = PixelOffsetMode.HighQuality

            Using wrapAttributes = New ImageAttributes()
                ' Mirroring at the edges stops interpolation from blending a dark fringe into the
                ' border pixels.
                wrapAttributes.SetWrapMode(WrapMode.TileFlipXY)
                imageGraphics.DrawImage(image, rect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, wrapAttributes)
            End Using

        End Using

        Return dstImage
    End Function

    Public Shared Function MeterPerSecondToG(ByVal value As Double) As Double
        Return value / 9.81
    End Function

    Public Shared Function GToMeterPerSecond(ByVal value As Double) As Double
        Return value * 9.81
    End Function

    Public Shared Function GetDistance(ByVal LocationA As Point, ByVal LocationB As Point) As Integer
        ' Straight-line pixel distance rounded to an integer, for example (0,0) to (3,4) gives 5.
        If LocationA = LocationB Then Return 0
        Dim DiffX As Double = LocationA.X - LocationB.X
        Dim DiffY As Double = LocationA.Y - LocationB.Y
        Return CInt(Math.Sqrt(Math.Pow(DiffX, 2) + Math.Pow(DiffY, 2)))
    End Function

    Public Shared Function IsDialogOpen(ByVal title As String) As Boolean
        Return (FindWindow("#32770", title) <> IntPtr.Zero)
    End Function

    Public Shared Sub CloseDialog(ByVal title As String)
        Dim lWnd As IntPtr = FindWindow("#32770", title)
        If lWnd <> IntPtr.Zero Then
            SendMessage(lWnd, &H112S, New IntPtr(&HF060), IntPtr.Zero)
        End If
    End Sub

    Public Shared Sub DoMouseClick(ByVal location As Point)
        DoMouseClick(CUInt(location.X), CUInt(location.Y))
    End Sub

    Public Shared Sub DoMouseClick(ByVal x As UInt32, ByVal y As UInt32)
        ' Flags &H8007 are move (1) to an absolute place (&H8000), given from 0 to 65535 across the
        ' primary screen, then left-down (2) plus left-up (4), a full left click there.
        mouse_event(&H8007, x * 65535 \ (Screen.PrimaryScreen.Bounds.Width - 1), y * 65535 \ (Screen.PrimaryScreen.Bounds.Height - 1), 0, 0)
    End Sub

End Class
