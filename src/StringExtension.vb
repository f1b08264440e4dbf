Option Compare Text

Imports System.IO

Public Module StringExtension

    ''' <summary>
    ''' True only when both paths are rooted and name the same location after normalizing, so case
    ''' and trailing separators are ignored. Any exception from parsing ends in False.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function PathEquals(base As String, value As String) As Boolean
        Try
            If Not Path.IsPathRooted([base]) Then Return False
            If Not Path.IsPathRooted(value) Then Return False

            Dim _base As String = NormalizePath([base])
            Dim _value As String = NormalizePath(value)
            Return _base.Equals(_value)
        Catch ex As Exception
            Return False
        End Try
    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function PathContains(base As String, value As String) As Boolean
        Try
            If Not Path.IsPathRooted([base]) Then Return False
            If Not Path.IsPathRooted(value) Then Return False

            Dim _base As String = NormalizePath([base])
            Dim _value As String = NormalizePath(value)
            Dim ParentPart As String() = _base.Split(Path.DirectorySeparatorChar)
            Dim RelativePart As String() = _value.Split(Path.DirectorySeparatorChar)

            ' True when every segment of value equals the same segment of base, so value is base
            ' itself or one of its ancestors. A value with more segments than base throws on the
            ' index and returns False.
            For i As Integer = 0 To RelativePart.Count - 1
                If Not ParentPart(i).Equals(RelativePart(i)) Then Return False
            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function NormalizePath(base As String) As String
        If Not Path.IsPathRooted([base]) Then Return String.Empty
        ' Trailing separators are trimmed and the result is upper-cased, so "C:\Data\" and
        ' "c:\data" both become "C:\DATA".
        Return Path.GetFullPath(New Uri([base]).LocalPath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar).ToUpperInvariant
    End Function

    <Runtime.CompilerServices.Extension()> _
    Public Function ReplaceCaseInsensitive(str As String, oldValue As String, newValue As String) As String
        Dim location As Integer
        Dim lastLocation As Integer
        lastLocation = 0
        ReplaceCaseInsensitive = str
        location = ReplaceCaseInsensitive.IndexOf(oldValue, StringComparison.InvariantCultureIgnoreCase)

        Do While location > -1
            ReplaceCaseInsensitive = ReplaceCaseInsensitive.Remove(location, oldValue.Length)
            ReplaceCaseInsensitive = ReplaceCaseInsensitive.Insert(location, newValue)
            lastLocation = location + newValue.Length
            ' The search resumes after the inserted text, so a newValue that contains oldValue is
            ' not matched again.
            location = ReplaceCaseInsensitive.IndexOf(oldValue, lastLocation, StringComparison.InvariantCultureIgnoreCase)
        Loop

    End Function

End Module
