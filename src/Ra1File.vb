' Reads and writes the version-1 RA1 recording. Its binary layout holds a header of file id and
' version strings, then the motion samples, then the magnetic chrono timestamps, then the minor
' settings: map path, chrono type, video path and offset, and the new flag. Load parses that
' layout and hands a file with another id to RmzFile; it then derives acceleration through the
' nested AccelGps, the maximum speed and whether any angle is present. Save rewrites the whole
' file from the in-memory lists and fields, and each minor property setter calls it as soon as its
' value changes, so a path must be set before those setters are used. The shared helpers read or
' patch one minor field directly in the file by skipping the fixed-size records, without loading
' it. The file operations report failure through the shared _lastError, which GetLastError
' returns.
Option Compare Text

#Region "Imports"

Imports Matrix
Imports System.IO

#End Region ' Imports

Partial Public Class Ra1File

#Region "Members"

    ''' <summary>
    ''' Save writes this first as a length-prefixed string. Load treats a file whose first string
    ''' differs as an RmzFile, while the shared field helpers reject such a file as an invalid
    ''' format.
    ''' </summary>
    Public Const FileId As String = "RA1"
    Public Const CurrentVersion As String = "1.0.0.0"

    Public Const FileExtension As String = ".ra1"

    ' File
    Protected _path As String = String.Empty
    Protected _name As String = String.Empty
    ''' <summary>
    ''' Filled by Load from the header, or from RmzFile for a non-RA1 file; Save writes
    ''' CurrentVersion, not this value.
    ''' </summary>
    Protected _version As String = String.Empty

    ' File Major Datas
    Protected _dataAcqList As New List(Of DataAcq)
    ''' <summary>
    ''' Load reads each chrono as a UInt32 timestamp, and the shared helpers skip four bytes per
    ''' entry.
    ''' </summary>
    Protected _magneticChronoList As New List(Of ChronoMeasurement)

    ' File Minor Datas
    Protected _mapPath As String = String.Empty
    Protected _chronoType As Byte = 0
    Protected _videoPath As String = String.Empty
    Protected _videoOffset As Double = 0
    Protected _flagNew As Boolean = False

    ''' <summary>
    ''' Set only by Load, to the highest Speed among the loaded samples or 0 for an empty list; it
    ''' is not recomputed when DataAcqList changes afterwards.
    ''' </summary>
    Protected _speedMax As Double = 0
    ''' <summary>
    ''' Set only by Load: True when any loaded sample has a non-zero AngleX.
    ''' </summary>
    Protected _isAngleValid As Boolean = False

    ''' <summary>
    ''' One slot shared by every instance and by the shared helpers, so each file operation clears
    ''' or overwrites the message left by the previous one; read it right after the call that
    ''' failed.
    ''' </summary>
    Protected Shared _lastError As String = String.Empty

#End Region ' Members

#Region "Constructors"

    ''' <summary>
    ''' Leaves Path empty, so Save and the saving property setters fail with the invalid path
    ''' message until a path is set or SaveAs is called.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Turns a False result from Load into an exception carrying _lastError; for a non-RA1 file
    ''' that text is the message RmzFile threw.
    ''' </summary>
    Public Sub New(ByVal path As String)
        If Not Load(path) Then
            Throw New Exception(_lastError)
        End If
    End Sub

#End Region ' Constructors

#Region "Properties"

    ' File Version
    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from Path on each read, without directory and extension.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return System.IO.Path.GetFileNameWithoutExtension(_path)
        End Get
    End Property

    ' File Major Datas
    Public ReadOnly Property DataAcqList() As List(Of DataAcq)
        Get
            ' The live list is returned. Changes made through it reach the disk only on the next
            ' Save, and MaxSpeed and IsAngleValid are not recomputed.
            Return _dataAcqList
        End Get
    End Property

    Public ReadOnly Property MagneticChronoList() As List(Of ChronoMeasurement)
        Get
            Return _magneticChronoList
        End Get
    End Property

    ' File Minor Datas
    Public Property [MapPath]() As String
        Get
            Return _mapPath
        End Get
        Set(ByVal value As String)
            ' Equals keeps an unchanged, case-identical value from rewriting the file. Any change
            ' calls Save at once and drops its Boolean result, so a failed save shows only through
            ' GetLastError while the new value stays in memory.
            If Not _mapPath.Equals(value) Then
                _mapPath = value
                Save()
            End If
        End Set
    End Property

    Public Property [ChronoType]() As Byte
        Get
            Return _chronoType
        End Get
        Set(ByVal value As Byte)
            ' Same save-on-change rule as MapPath.
            If _chronoType <> value Then
                _chronoType = value
                Save()
            End If
        End Set
    End Property

    Public Property VideoPath() As String
        Get
            Return _videoPath
        End Get
        Set(ByVal value As String)
            ' Same save-on-change rule as MapPath.
            If Not _videoPath.Equals(value) Then
                _videoPath = value
                Save()
            End If
        End Set
    End Property

    Public Property VideoOffset() As Double
        Get
            Return _videoOffset
        End Get
        Set(ByVal value As Double)
            ' Same save-on-change rule as MapPath.
            If _videoOffset <> value Then
                _videoOffset = value
                Save()
            End If
        End Set
    End Property

    Public Property [FlagNew]() As Boolean
        Get
            Return _flagNew
        End Get
        Set(ByVal value As Boolean)
            ' Same save-on-change rule as MapPath.
            If [_flagNew] <> value Then
                [_flagNew] = value
                Save()
            End If
        End Set
    End Property

    Public ReadOnly Property [MaxSpeed]() As Double
        Get
            Return [_speedMax]
        End Get
    End Property

    Public ReadOnly Property IsAngleValid() As Boolean
        Get
            Return _isAngleValid
        End Get
    End Property

#End Region ' Properties

#Region "Methods"

    ''' <summary>
    ''' Rewrites the whole file at Path from the in-memory state, in the order Load reads it back.
    ''' Returns True only when every write succeeded; otherwise _lastError holds a localized
    ''' message.
    ''' </summary>
    Public Overridable Function Save() As Boolean
        Dim resultFlag As Boolean = False
        _lastError = String.Empty

        Try
            ' Path specified ?
            If _path.Equals(String.Empty) Then
                ' Reached when no path has been set; nothing is opened or created.
                _lastError = ResourceManager.GetText("file_system", "save_file_error_info", System.IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf + _
                             ResourceManager.GetText("file_system", "invalid_file_path_info")
                Return False
            End If

            ' If File Already Exists. Is ReadOnly ?
            If System.IO.File.Exists(_path) Then
                ' Checked up front so that the message names the read-only cause, instead of the
                ' generic save error that opening the file for writing would produce.
                Dim fi As New System.IO.FileInfo(_path)
                If fi.IsReadOnly Then
                    _lastError = ResourceManager.GetText("file_system", "save_file_error_info", System.IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf + _
                                 ResourceManager.GetText("file_system", "file_is_read_only_info")
                    Return False
                End If
            End If

            ' File open or create
            Dim fs As New System.IO.FileStream(_path, FileMode.Create, FileAccess.ReadWrite)
            ' FileMode.Create truncates an existing file, so the old content is gone from here on.
            ' BinaryWriter gives strings a length prefix, which is what ReadString in Load
            ' expects.
            Dim bw As New System.IO.BinaryWriter(fs)
            Try
                ' Write File Header
                bw.Write(FileId)
                bw.Write(CurrentVersion)

                ' Write Data Body
                bw.Write(_dataAcqList.Count)
                ' Only raw values are stored, each narrowed to Single; Speed, Accel, AccelX and
                ' Angle are rebuilt on Load. Load reads the timestamp as a UInt32, and the shared
                ' helpers skip 28 bytes per record: four for the timestamp and four for each of
                ' the six Singles.
                For Each Motion As DataAcq In _dataAcqList
                    bw.Write(Motion.Timestamp)
                    bw.Write(CSng(Motion.Coordinate.Longitude))
                    bw.Write(CSng(Motion.Coordinate.Latitude))
                    bw.Write(CSng(Motion.SpeedRaw))
                    bw.Write(CSng(Motion.AngleX))
                    bw.Write(CSng(Motion.AccelRawX))
                    bw.Write(CSng(Motion.AccelY))
                Next

                ' Write File Major Datas
                bw.Write(MagneticChronoList.Count)
                ' Only the Timestamp of each chrono is written.
                For Each chrono As ChronoMeasurement In MagneticChronoList
                    bw.Write(chrono.Timestamp)
                Next

                ' File Minor Datas
                bw.Write(_mapPath)
                bw.Write(_chronoType)
                bw.Write(_videoPath)
                bw.Write(_videoOffset)
                bw.Write(_flagNew)

                ' After FileMode.Create the stream already ends here, so this only pins the length
                ' to the bytes just written.
                fs.SetLength(fs.Position)

                resultFlag = True

            Catch ex As Exception

                ' A write failure lands here after the file was truncated, so the file keeps only
                ' what was written before the error.
                _lastError = ResourceManager.GetText("file_system", "save_file_error_info", System.IO.Path.GetFileNameWithoutExtension(_path)) + vbCrLf + _
                             ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            ' File close
            fs.Close()

        Catch ex As Exception
            ' Reached when the FileStream cannot be opened, for example in a missing directory or
            ' with access denied; the message then carries no cause.
            _lastError = ResourceManager.GetText("file_system", "save_file_error_info", System.IO.Path.GetFileNameWithoutExtension(_path))
        End Try

        Return resultFlag
    End Function

    ''' <summary>
    ''' Reads a version-1 .ra1 (a later version is refused). Any other content is handed to
    ''' RmzFile, so an .rmz recording loads too, and so does an .rmz that Save has since rewritten
    ''' in this layout. Speed is the stored km/h value, Accel and AccelX come from its changes,
    ''' Angle is the stored angle. Failures return False with _lastError set.
    ''' </summary>
    Public Function Load(ByVal path As String) As Boolean
        Dim resultFlag As Boolean = False
        Dim isRmz As Boolean = False
        _lastError = String.Empty
        ' Path is taken before opening, so the instance keeps the new path even when loading
        ' fails, and a later Save targets it.
        _path = path

        Try
            Dim fs As New System.IO.FileStream(path, FileMode.Open, FileAccess.Read)
            Dim br As New System.IO.BinaryReader(fs)
            Try
                ' File Id
                isRmz = String.Compare(FileId, br.ReadString) <> 0
                If isRmz Then Exit Try

                ' File Version
                _version = br.ReadString
                ' A newer version leaves resultFlag and isRmz False, so Load returns False without
                ' reading any samples.
                If String.Compare(_version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)) + vbCrLf + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Data Body - Motions, in the order Save writes them
                Dim accelGps As New AccelGps
                ' The count is read once as the loop's upper bound; a count of 0 or less runs no
                ' iteration.
                For i As Integer = 1 To br.ReadInt32()
                    Dim acq As New DataAcq
                    acq.Timestamp = br.ReadUInt32
                    acq.Coordinate.Longitude = br.ReadSingle
                    acq.Coordinate.Latitude = br.ReadSingle
                    acq.SpeedRaw = br.ReadSingle
                    acq.AngleX = br.ReadSingle
                    acq.AccelRawX = br.ReadSingle
                    acq.AccelY = br.ReadSingle
                    ' Save never writes these derived fields, so each load recomputes them from
                    ' the stored raw values.
                    acq.Speed = acq.SpeedRaw
                    ' Worked example: going from 36 to 54 km/h over 1000 ms gives a raw 5 m/s²
                    ' before AccelGps converts and filters it. The first sample yields 0.
                    acq.Accel = accelGps.GetValue(acq.Timestamp, acq.Speed)
                    acq.AccelX = acq.Accel
                    acq.Angle = acq.AngleX
                    _dataAcqList.Add(acq)
                Next

                ' Data Body - Chrono A
                For i As Integer = 1 To br.ReadInt32()
                    ' Each chrono holds only its UInt32 timestamp.
                    Dim chrono As New ChronoMeasurement
                    chrono.Timestamp = br.ReadUInt32
                    _magneticChronoList.Add(chrono)
                Next

                ' Minor
                _mapPath = br.ReadString
                _chronoType = br.ReadByte
                _videoPath = br.ReadString
                _videoOffset = br.ReadDouble
                _flagNew = br.ReadBoolean

                ' Set only after the last field is read, so MaxSpeed and IsAngleValid are computed
                ' only for a complete file.
                resultFlag = True
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            ' The stream is closed before RmzFile opens the same path.
            fs.Close()

            If isRmz Then
                ' RmzFile throws with its own message, which becomes _lastError below.
                Dim rmz As New RmzFile(path)
                ' The fields take the values RmzFile exposes. The lists are assigned by reference
                ' with no copy made here, and MaxSpeed and IsAngleValid are computed from them
                ' below.
                _version = rmz.Version
                _dataAcqList = rmz.MotionList
                _magneticChronoList = rmz.MagneticChronoList
                _mapPath = rmz.MapFilePath
                _chronoType = rmz.ChronoType
                _videoPath = rmz.VideoFilePath
                _videoOffset = rmz.VideoOffset
                _flagNew = rmz.FlagNew
                resultFlag = True
            End If
        Catch ex As Exception
            ' isRmz separates the two failure sources. An RmzFile failure keeps its own message,
            ' while a failure to open the file at all gets the generic open message.
            _lastError = If(isRmz, ex.Message, ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)))
        End Try

        If resultFlag Then
            ' Example: speeds 12.5, 30 and 18 give 30. An empty list gives 0, because Max would
            ' throw on it.
            _speedMax = If(_dataAcqList.Count > 0, _dataAcqList.Max(Function(acq) acq.Speed), 0)
            _isAngleValid = _dataAcqList.Exists(Function(acq) acq.AngleX <> 0)
        End If

        Return resultFlag
    End Function

    ''' <summary>
    ''' Changes Path before saving, so the instance keeps the new path even when the save fails.
    ''' </summary>
    Public Function SaveAs(ByVal path As String) As Boolean
        _path = path
        Return Save()
    End Function

    ''' <summary>
    ''' Returns the message of the most recent file operation of any Ra1File; it is empty after a
    ''' success.
    ''' </summary>
    Public Shared Function GetLastError() As String
        Return _lastError
    End Function

    ''' <summary>
    ''' Changes the new flag inside a file on disk without loading it. The method checks the id and
    ''' version, skips to the flag, and rewrites from there only when the stored value differs.
    ''' Returns True for any valid file, whether or not a write was needed.
    ''' </summary>
    Public Shared Function SetFlagNewValue(ByVal filePath As String, ByVal value As Boolean) As Boolean
        Dim resultFlag As Boolean = False
        Dim fs As FileStream
        Dim br As BinaryReader
        Dim bw As BinaryWriter
        _lastError = String.Empty
        Try
            ' File open
            fs = New System.IO.FileStream(filePath, FileMode.Open, FileAccess.ReadWrite)
            br = New System.IO.BinaryReader(fs)
            bw = New System.IO.BinaryWriter(fs)
            Try
                Dim size As Integer

                ' File Id
                If String.Compare(FileId, br.ReadString) <> 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
                    Exit Try
                End If

                ' File Version
                Dim version As String = br.ReadString
                If String.Compare(version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Data Body - Motions
                size = br.ReadInt32()
                ' 28 bytes per motion record, as Save writes them. Example: 100 records move the
                ' position 2800 bytes.
                br.BaseStream.Position += size * 28

                ' Data Body - Chrono A
                size = br.ReadInt32()
                ' Four bytes per chrono timestamp.
                br.BaseStream.Position += size * 4

                ' Minor
                br.ReadString()
                br.ReadByte()
                br.ReadString()
                br.ReadDouble()

                ' The reads just above pass over the map path, chrono type, video path and video
                ' offset; the strings have variable length, so they must be read to be skipped.
                ' This position is where the flag byte starts.
                Dim position As Long = fs.Position
                Dim s_LastFlag As Boolean = br.ReadBoolean

                ' New FlagNew Value ?
                If s_LastFlag <> value Then

                    ' Write New FlagNew
                    Dim bufferSize As Integer = br.BaseStream.Length - br.BaseStream.Position
                    ' Any bytes after the flag are kept and written back after the new value; for
                    ' a file written by Save this tail is empty. SetLength then ends the file at
                    ' the last written byte.
                    Dim buffer As Byte() = br.ReadBytes(bufferSize)
                    fs.Position = position
                    bw.Write(value)
                    bw.Write(buffer)
                    fs.SetLength(fs.Position)

                End If

                ' Also reached when the flag already had the requested value and nothing was
                ' written.
                resultFlag = True
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            ' File close
            fs.Close()
        Catch ex As Exception
            ' Reached when the file cannot be opened for reading and writing.
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return resultFlag
    End Function

    ''' <summary>
    ''' Reads the new flag from a file on disk, skipping to it the same way SetFlagNewValue does.
    ''' False is returned both for a stored False and for any failure, so callers check
    ''' GetLastError, which stays empty after a successful read.
    ''' </summary>
    Public Shared Function GetFlagNewValue(ByVal filePath As String) As Boolean
        Dim resultValue As Boolean = False
        Dim fs As FileStream
        Dim br As BinaryReader
        _lastError = String.Empty
        Try
            fs = New System.IO.FileStream(filePath, FileMode.Open, FileAccess.Read)
            br = New System.IO.BinaryReader(fs)
            Try
                Dim size As Integer

                ' File Id
                If String.Compare(FileId, br.ReadString) <> 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
                    Exit Try
                End If

                ' File Version
                Dim version As String = br.ReadString
                If String.Compare(version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Data Body - Motions
                size = br.ReadInt32()
                ' Same 28-byte motion stride as Save and SetFlagNewValue.
                br.BaseStream.Position += size * 28

                ' Data Body - Chrono A
                size = br.ReadInt32()
                br.BaseStream.Position += size * 4

                ' Minor
                br.ReadString()
                br.ReadByte()
                br.ReadString()
                br.ReadDouble()


                ' Read FlagNew Value
                resultValue = br.ReadBoolean

            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            fs.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return resultValue
    End Function


    ''' <summary>
    ''' Replaces the map path string in a file on disk. The string is length-prefixed, so its size
    ''' can change: the bytes after it are buffered, written after the new string, and SetLength
    ''' trims the leftover end.
    ''' </summary>
    Public Shared Function SetMapPath(ByVal filePath As String, ByVal value As String) As Boolean
        Dim resultFlag As Boolean = False
        Dim fs As FileStream
        Dim br As BinaryReader
        Dim bw As BinaryWriter
        _lastError = String.Empty
        Try
            ' File open
            fs = New System.IO.FileStream(filePath, FileMode.Open, FileAccess.ReadWrite)
            br = New System.IO.BinaryReader(fs)
            bw = New System.IO.BinaryWriter(fs)
            Try
                Dim size As Integer

                ' File Id
                If String.Compare(FileId, br.ReadString) <> 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
                    Exit Try
                End If

                ' File Version
                Dim version As String = br.ReadString
                If String.Compare(version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Data Body - Motions
                size = br.ReadInt32()
                br.BaseStream.Position += size * 28

                ' Data Body - Chrono A
                size = br.ReadInt32()
                br.BaseStream.Position += size * 4

                ' Minor
                Dim position As Long = fs.Position
                ' The map path is the first minor field, so the position taken just before this
                ' read is where the rewrite begins.
                Dim s_LastMapPath As String = br.ReadString

                ' New MapPath value ?
                If Not s_LastMapPath.Equals(value) Then

                    ' Write New MapPath
                    Dim bufferSize As Integer = br.BaseStream.Length - br.BaseStream.Position
                    ' Example: replacing "abc" (a one-byte prefix plus three bytes) with "a" (two
                    ' bytes) moves this tail two bytes earlier, and the file shrinks by two bytes.
                    Dim buffer As Byte() = br.ReadBytes(bufferSize)

                    fs.Position = position
                    bw.Write(value)
                    bw.Write(buffer)
                    fs.SetLength(fs.Position)
                End If

                ' Also True when the stored path already equalled value, a comparison that is
                ' case-sensitive.
                resultFlag = True
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            ' File close
            fs.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return resultFlag
    End Function

    ''' <summary>
    ''' Returns the stored map path, or an empty string on any failure. A stored path can itself be
    ''' empty, so GetLastError tells the two cases apart.
    ''' </summary>
    Public Shared Function GetMapPath(ByVal filePath As String) As String
        Dim resultValue As String = String.Empty
        Dim fs As FileStream
        Dim br As BinaryReader
        _lastError = String.Empty
        Try
            fs = New System.IO.FileStream(filePath, FileMode.Open, FileAccess.Read)
            br = New System.IO.BinaryReader(fs)
            Try
                Dim size As Integer

                ' File Id
                If String.Compare(FileId, br.ReadString) <> 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
                    Exit Try
                End If

                ' File Version
                Dim version As String = br.ReadString
                If String.Compare(version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Data Body - Motions
                size = br.ReadInt32()
                br.BaseStream.Position += size * 28

                ' Data Body - Chrono A
                size = br.ReadInt32()
                br.BaseStream.Position += size * 4

                ' Minor
                resultValue = br.ReadString

            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath)) + vbCrLf + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            fs.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(filePath))
        End Try

        Return resultValue
    End Function

    ''' <summary>
    ''' Equal when both are Nothing, or when both lists match element by element under the given
    ''' comparers and all five minor fields match. Path, version, MaxSpeed and IsAngleValid are not
    ''' compared.
    ''' </summary>
    Public Overloads Shared Function [Equals](ByVal x As Ra1File, ByVal y As Ra1File) As Boolean
        ' First, handle the case where either one or both are null.
        If x Is Nothing And y Is Nothing Then
            Return True
        ElseIf x Is Nothing Or y Is Nothing Then
            Return False
        End If

        ' Major Datas
        If Not x.DataAcqList.SequenceEqual(y.DataAcqList, New DataAcqEqualityComparer) Then Return False
        If Not x.MagneticChronoList.SequenceEqual(y.MagneticChronoList, New ChronoMeasurementEqualityComparer) Then Return False

        ' Minor data
        If Not x.MapPath.Equals(y.MapPath) Then Return False
        If Not x.ChronoType = y.ChronoType Then Return False
        If Not x.VideoPath.Equals(y.VideoPath) Then Return False
        If Not x.VideoOffset = y.VideoOffset Then Return False
        If Not x.FlagNew = y.FlagNew Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Delegates to the shared overload with Me as the first argument, so a Nothing value gives
    ''' False.
    ''' </summary>
    Public Overloads Function [Equals](ByVal value As Ra1File) As Boolean
        Return [Equals](Me, value)
    End Function

    ''' <summary>
    ''' Example: 36 km/h gives 10 m/s.
    ''' </summary>
    Private Shared Function Kmh_To_Ms(ByVal value As Double) As Double
        Return value * 1000 / 3600
    End Function

    ''' <summary>
    ''' Example: 10 m/s gives 36 km/h.
    ''' </summary>
    Private Shared Function Ms_To_Kmh(ByVal value As Double) As Double
        Return value * 3600 / 1000
    End Function

    ''' <summary>
    ''' Uses 9.81 as one g, so 2 g gives 19.62.
    ''' </summary>
    Private Shared Function g_To_Ms2(ByVal value As Double) As Double
        Return value * 9.81
    End Function

    ''' <summary>
    ''' Example: 19.62 m/s² gives 2.
    ''' </summary>
    Private Shared Function Ms2_To_g(ByVal value As Double) As Double
        Return value / 9.81
    End Function

#End Region ' Methods

#Region "Nested types"

    ''' <summary>
    ''' Turns successive speed samples into an acceleration by differencing against the previous
    ''' call. One instance must therefore be fed the samples of a single recording, in order.
    ''' </summary>
    Private Class AccelGps
        ''' <summary>
        ''' Passed to FilterLowPass.Update for each sample that produces a value.
        ''' </summary>
        Private Const ACCEL_FROM_GPS_SPEED_FILTER_COEF As Integer = 12

        Private _previousTimestamp As UInt32 = 0
        Private _previousSpeed As Double = 0
        Private _accelFromGpsSpeedFilter As New FilterLowPass

        ' Class constructor.
        Public Sub New()
        End Sub

#Region "Methods"

        ' Get value.
        Public Function GetValue(ByVal timestamp As UInt32, ByVal speed As Double) As Double
            ' Returns 0 without touching the filter when the timestamp did not increase or the
            ' previous speed was 0; this covers the first call and any sample after a stop.
            ' Otherwise the speed change in km/h becomes m/s and is divided by the gap in seconds,
            ' treating timestamps as milliseconds. The result then passes through
            ' Utils.MeterPerSecondToG and the filter.
            Dim value As Double = 0

            ' Speed evolution ?
            If timestamp > _previousTimestamp And _previousSpeed <> 0 Then
                ' Requires accel.
                ' Speed evolution (m/s) / Time interval = 'g' accel
                value = Utils.MeterPerSecondToG((speed - _previousSpeed) * 1000 / 3600 / ((timestamp - _previousTimestamp) / 1000))
                ' Filter.
                value = _accelFromGpsSpeedFilter.Update(value, ACCEL_FROM_GPS_SPEED_FILTER_COEF)
            End If

            ' Register speed for next loop
            _previousTimestamp = timestamp
            ' Stored even when no value was computed, so the next call differences against this
            ' sample.
            _previousSpeed = speed

            Return value
        End Function

#End Region ' Methods

    End Class

#End Region ' Nested types

End Class
