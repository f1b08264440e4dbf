' Reads and rewrites a versioned binary file whose header is a file id string followed by a
' version string. When the version matches the base class's version, each operation closes its
' stream and hands off to the base implementation. When it matches this class's version, the code
' handles the fields itself, in this order: a Boolean flag, the map path, the video path, a
' single-precision video offset, then a tail of bytes it never interprets. Edits are made in place
' by capturing the tail, rewinding, writing the new values plus the tail, and truncating. Failures
' come back as a False or empty result, with the message left in the shared `_lastError`.
Option Compare Text

Public Class Ra1File_v2
    Inherits Ra1File
    ''' <summary>
    ''' Version string written after the file id that selects the layout handled here rather than
    ''' the base layout.
    ''' </summary>
    Public Const CurrentVersion As String = "2.0.0.0"
    Public Const AccelMax As Single = 2.0
    Public Const AngleMax As Single = 90.0
    Dim _creationDateTime As DateTime = DateTime.Now
    Dim _angleOffset As Integer = -1
    Dim _angleMax As Single = 0.0
    Dim _angleMin As Single = 0


#Region "Interface"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' `Load` reports failure by returning False and filling `_lastError`. The constructor turns
    ''' that into an exception so a failed load never yields an object.
    ''' </summary>
    Public Sub New(path As String)
        MyBase.New()
        If Not Load(path) Then
            Throw New Exception(_lastError)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites only the header fields from the in-memory values and keeps every byte after the
    ''' video offset unchanged. Returns False with `_lastError` set on a wrong id, an unknown
    ''' version or an I/O error.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        Dim result As Boolean = False
        _lastError = String.Empty

        Try
            Dim stream As New System.IO.FileStream(_path, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Dim reader As New IO.BinaryReader(stream)
            Dim writer As New IO.BinaryWriter(stream)
            Try
                If String.Compare(FileId, reader.ReadString()) = 0 Then
                    Dim version = reader.ReadString()
                    If String.Compare(version, Ra1File.CurrentVersion) = 0 Then
                        ' The stream is closed before delegating so the base save can open the
                        ' same file itself.
                        stream.Close()
                        Return MyBase.Save()
                    ElseIf String.Compare(version, CurrentVersion) = 0 Then
                        ' The position just after the version string, where the flag starts; the
                        ' rewrite begins here.
                        Dim pos = stream.Position
                        ' These reads only move the stream past the old header fields, and their
                        ' values are discarded. Reading them is what locates the start of the
                        ' tail.
                        Dim flagNew = reader.ReadBoolean()
                        Dim mapPath = reader.ReadString()
                        Dim videoPath = reader.ReadString()
                        Dim videoOffset = reader.ReadSingle()
                        ' Everything after the video offset is buffered whole. `CInt` caps this at
                        ' files under 2 GB.
                        Dim rest = reader.ReadBytes(CInt(reader.BaseStream.Length - reader.BaseStream.Position))

                        stream.Position = pos

                        writer.Write(_flagNew)
                        writer.Write(_mapPath)
                        writer.Write(_videoPath)
                        ' `CSng` keeps the field at 4 bytes, matching the `ReadSingle` used to
                        ' skip it.
                        writer.Write(CSng(_videoOffset))
                        writer.Write(rest)
                        ' Truncation is needed because strings are length-prefixed and may shrink.
                        ' For example, replacing a 10-character ASCII map path with a 4-character
                        ' one moves the tail 6 bytes earlier and leaves 6 stale bytes at the end
                        ' unless the length is cut.
                        stream.SetLength(stream.Position)

                        result = True
                    Else
                        _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf +
                            ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    End If
                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
                End If
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            stream.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(_path))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Reads only the leading Boolean after the header. It returns False both for a stored False
    ''' and for any failure, so callers need `_lastError` to tell the two apart.
    ''' </summary>
    Public Shared Function GetFlagNewValue(ByVal filePath As String) As Boolean
        Dim result = False
        _lastError = String.Empty

        Try
            Dim stream As New System.IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim reader As New IO.BinaryReader(stream)
            Try
                If String.Compare(FileId, reader.ReadString()) = 0 Then
                    Dim version = reader.ReadString()
                    If String.Compare(version, Ra1File.CurrentVersion) = 0 Then
                        stream.Close()
                        ' The stream is closed first so the base reader can open the file itself.
                        Return Ra1File.GetFlagNewValue(filePath)
                    ElseIf String.Compare(version, CurrentVersion) = 0 Then
                        result = reader.ReadBoolean()
                    Else
                        _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                            ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    End If
                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
                End If
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            stream.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Replaces the stored map path in place and keeps every later byte. It returns True when the
    ''' path was written and also when it was already equal.
    ''' </summary>
    Public Shared Function SetMapPath(ByVal filePath As String, ByVal value As String) As Boolean
        Dim result = False
        _lastError = String.Empty
        Try
            Dim stream As New System.IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.ReadWrite)
            Dim reader As New IO.BinaryReader(stream)
            Dim writer As New IO.BinaryWriter(stream)
            Try
                If String.Compare(FileId, reader.ReadString()) = 0 Then
                    Dim version = reader.ReadString()
                    If String.Compare(version, Ra1File.CurrentVersion) = 0 Then
                        stream.Close()
                        Return Ra1File.SetMapPath(filePath, value)
                    ElseIf String.Compare(version, CurrentVersion) = 0 Then
                        Dim flagNew = reader.ReadBoolean()
                        ' Captured after the flag, because only the map path and what follows it
                        ' get rewritten.
                        Dim pos = stream.Position
                        Dim mapPath = reader.ReadString()

                        ' An ordinal comparison. An identical path leaves the file untouched,
                        ' while a case-only difference still triggers a rewrite.
                        If Not mapPath.Equals(value) Then
                            Dim rest = reader.ReadBytes(CInt(reader.BaseStream.Length - reader.BaseStream.Position))

                            stream.Position = pos

                            writer.Write(value)
                            writer.Write(rest)
                            ' Truncation drops leftover bytes when the new path encodes shorter
                            ' than the old one.
                            stream.SetLength(stream.Position)
                        End If

                        result = True
                    Else
                        _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                            ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    End If
                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
                End If
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            stream.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the stored map path, or an empty string on any failure, so an empty result alone
    ''' does not mean the path is blank.
    ''' </summary>
    Public Shared Function GetMapPath(ByVal filePath As String) As String
        Dim result = String.Empty
        _lastError = String.Empty
        Try
            Dim stream As New System.IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)
            Dim reader As New IO.BinaryReader(stream)
            Try
                If String.Compare(FileId, reader.ReadString()) = 0 Then
                    Dim version = reader.ReadString()
                    If String.Compare(version, Ra1File.CurrentVersion) = 0 Then
                        stream.Close()
                        Return Ra1File.GetMapPath(filePath)
                    ElseIf String.Compare(version, CurrentVersion) = 0 Then
                        ' The flag is read only to move past it to the map path.
                        Dim flagNew = reader.ReadBoolean()
                        result = reader.ReadString()
                    Else
                        _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                            ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    End If
                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
                End If
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            stream.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return result
    End Function

#End Region


End Class
