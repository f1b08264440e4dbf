' Reads and writes a binary recording: ID and version strings, a counted list of motion records, a
' counted list of chrono timestamps, then map path, chrono type, video path, video offset and a
' flag. Open fills the properties and derives acceleration and MaxSpeed, and Save rewrites the
' whole file. The shared helpers skip the lists through the MoveTillVersion chain to read or patch
' one trailing field in place, so they depend on the field order Open and Save use.
Option Compare Text

Imports System.IO
Imports System.Linq

Partial Public Class RmzFile

    ''' <summary>
    ''' Written first as a length-prefixed string; Open and the shared helpers refuse a file whose
    ''' first string differs.
    ''' </summary>
    Private Const FILE_ID As String = "RMZ"

    ''' <summary>
    ''' Save always writes this version with every field; Open refuses a file whose version string
    ''' sorts after it, such as "1.5".
    ''' </summary>
    Private Const FILE_CURRENT_VERSION As String = "1.4"
    Private Const FILE_EXTENSION As String = ".rmz"
    Public Const FileExtension As String = ".rmz"

    Private _path As String = String.Empty 'Full File path (Path + Name + FileExtension)
    Private _name As String = String.Empty 'File Name
    Private _version As String = String.Empty 'File Version ID

    'Data
    Private _motionList As New List(Of DataAcq)

    Private _magneticChronoList As New List(Of ChronoMeasurement)

    Private _mapFilePath As String = String.Empty
    Private _chronoType As Byte = 0
    Private _videoFilePath As String = String.Empty
    Private _videoOffset As Double = 0

    ''' <summary>
    ''' Stored as the last field of a 1.4 file, which GetFlagNewValue and SetFlagNewValue read or
    ''' patch without loading the records.
    ''' </summary>
    Private _flagNew As Boolean = False

    Private _maxSpeed As Double = 0 'maximum speed registered for all the traces / for the LineControls 3D and 2D

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Loads the file at once, so any failure in Open surfaces as an exception from the
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal path As String)

        Open(path)

    End Sub

#Region "Class Properties"

    Public Property Version() As String
        Get
            Return _version
        End Get
        Private Set(value As String)
            _version = value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(value As String)
            _path = value
            ' Keeps Name in step with Path; the error messages use Name, which is why Open sets
            ' Path before touching the file.
            Name = System.IO.Path.GetFileNameWithoutExtension(value)
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    'Data
    Public Property MotionList() As List(Of DataAcq)
        Get
            Return _motionList
        End Get
        Set(value As List(Of DataAcq))
            _motionList = value
        End Set
    End Property

    Public Property MagneticChronoList() As List(Of ChronoMeasurement)
        Get
            Return _magneticChronoList
        End Get
        Set(value As List(Of ChronoMeasurement))
            _magneticChronoList = value
        End Set
    End Property

    Public Property MapFilePath() As String
        Get
            Return _mapFilePath
        End Get
        Set(value As String)
            _mapFilePath = value
        End Set
    End Property

    Public Property ChronoType() As Byte
        Get
            Return _chronoType
        End Get
        Set(value As Byte)
            _chronoType = value
        End Set
    End Property

    Public Property VideoFilePath() As String
        Get
            Return _videoFilePath
        End Get
        Set(value As String)
            _videoFilePath = value
        End Set
    End Property

    Public Property VideoOffset() As Double
        Get
            Return _videoOffset
        End Get
        Set(value As Double)
            _videoOffset = value
        End Set
    End Property

    Public Property FlagNew() As Boolean
        Get
            Return _flagNew
        End Get
        Set(value As Boolean)
            _flagNew = value
        End Set
    End Property

    Public Property MaxSpeed() As Double
        Get
            Return _maxSpeed
        End Get
        Set(value As Double)
            _maxSpeed = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reads what Save writes, or an older version of it: 1.0 and 1.1 stop after the chrono list,
    ''' 1.2 adds the map path, 1.3 the chrono type and video path, 1.4 the video offset and the
    ''' flag (see the MoveTillVersion helpers). Timestamps go through TimestampCorrection, Speed is
    ''' the stored km/h value and Accel/AccelX come from its changes. Throws with the reason.
    ''' </summary>
    Public Sub Open(ByVal path As String)

        Dim motionFileReader As BinaryReader
        ' Message key for the final Catch; it stays the format key unless the version check below
        ' replaces it.
        Dim errorInfo As String = "invalid_file_format_info"

        Me.Path = path

        Try
            motionFileReader = New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
        Catch ex As Exception
            Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", Name))
        End Try

        Try
            'Vérification du type de fichier
            If Not motionFileReader.ReadString.Equals(FILE_ID) Then Throw New Exception

            'Vérification de la Version du fichier
            Version = motionFileReader.ReadString
            ' A string comparison, not a numeric one: "1.5" sorts after "1.4" and is refused with
            ' the version message.
            If String.Compare(Version, FILE_CURRENT_VERSION) > 0 Then
                errorInfo = "incorrect_file_version_info"
                Throw New Exception
            End If

            Dim timestamps As New TimestampCorrection
            Dim accelGps As New AccelGps
            MotionList = New List(Of DataAcq)
            ' The count is read once when the loop starts, and 0 gives an empty list. Each record
            ' is a UInt32 timestamp, four Doubles and an Int32 angle, 40 bytes, the same sequence
            ' MoveTillVersion1_0 skips.
            For i As Integer = 1 To motionFileReader.ReadInt32()
                Dim record As New DataAcq
                ' Timestamps are corrected in file order and the corrected values are kept, so a
                ' later Save writes them instead of the raw ones.
                record.Timestamp = timestamps.GetValue(motionFileReader.ReadUInt32())
                record.Coordinate.Longitude = motionFileReader.ReadDouble()
                record.Coordinate.Latitude = motionFileReader.ReadDouble()
                record.SpeedRaw = motionFileReader.ReadDouble()
                ' Stored multiplied by 100; Save multiplies again, so 0.25 is stored as 25.
                record.AccelRawX = motionFileReader.ReadDouble() / 100
                record.AngleX = motionFileReader.ReadInt32()
                record.Speed = record.SpeedRaw
                ' Accel comes from the speed change between corrected timestamps, not from the
                ' stored AccelRawX; AccelGps remembers the previous record, so records must pass
                ' through it in order.
                record.Accel = accelGps.GetValue(record.Timestamp, record.Speed)
                record.AccelX = record.Accel
                record.Angle = record.AngleX
                MotionList.Add(record)
            Next

            MagneticChronoList = New List(Of ChronoMeasurement)
            For i As Integer = 1 To motionFileReader.ReadInt32()
                Dim record As New ChronoMeasurement
                record.Timestamp = motionFileReader.ReadUInt32()
                MagneticChronoList.Add(record)
            Next

            ' A property whose field is absent in an older version keeps the value it already had,
            ' such as the default of a new instance.
            If String.Compare(Version, "1.2") >= 0 Then MapFilePath = motionFileReader.ReadString
            If String.Compare(Version, "1.3") >= 0 Then
                Me.ChronoType = motionFileReader.ReadByte
                VideoFilePath = motionFileReader.ReadString
            End If
            If String.Compare(Version, "1.4") >= 0 Then
                VideoOffset = motionFileReader.ReadDouble
                FlagNew = motionFileReader.ReadBoolean
            End If

            ' An empty motion list gives 0, since Max would throw on an empty sequence.
            MaxSpeed = If(MotionList.Count > 0, MotionList.Max(Function(x) x.Speed), 0)

        Catch ex As Exception
            ' Every failure after opening, short reads at end of stream included, becomes one
            ' exception carrying the open message and the errorInfo reason; Finally still closes
            ' the reader.
            Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", Name) & ControlChars.NewLine & _
                ResourceManager.GetText("file_system", errorInfo))
        Finally
            motionFileReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the whole file in the 1.4 layout whatever Version holds and returns True only when
    ''' every field was written; the Catches swallow all exceptions, the read-only one below
    ''' included, so failure just returns False.
    ''' </summary>
    Public Function Save() As Boolean

        Dim Result As Boolean = False
        Dim motionFileWriter As BinaryWriter

        Try
            If File.Exists(Path) Then
                If New FileInfo(Path).IsReadOnly Then
                    Throw New Exception(ResourceManager.GetText("file_system", "save_file_error_info", Name) & ControlChars.NewLine & _
                    ResourceManager.GetText("file_system", "file_is_read_only_info"))
                End If
            End If

            motionFileWriter = New BinaryWriter(New FileStream(Path, FileMode.Create, FileAccess.ReadWrite))

            Try

                'Header - File ID
                motionFileWriter.Write(FILE_ID)
                'Header - File Version
                motionFileWriter.Write(FILE_CURRENT_VERSION)

                'Motion Record list
                motionFileWriter.Write(MotionList.Count)
                For Each record In MotionList
                    motionFileWriter.Write(record.Timestamp)
                    motionFileWriter.Write(record.Coordinate.Longitude)
                    motionFileWriter.Write(record.Coordinate.Latitude)
                    motionFileWriter.Write(record.SpeedRaw)

                    ' Reverses the division in Open; AngleX goes out as Int32, so CInt rounds off
                    ' any fraction it carries.
                    motionFileWriter.Write(record.AccelRawX * 100)
                    motionFileWriter.Write(CInt(record.AngleX))
                Next

                'Magnetic Chrono list
                motionFileWriter.Write(MagneticChronoList.Count)
                For Each record In MagneticChronoList
                    motionFileWriter.Write(record.Timestamp)
                Next

                ' The tail in the order Open reads it, which the MoveTillVersion helpers also
                ' follow to reach the flag.
                motionFileWriter.Write(MapFilePath)
                motionFileWriter.Write(Me.ChronoType)
                motionFileWriter.Write(VideoFilePath)
                motionFileWriter.Write(VideoOffset)
                motionFileWriter.Write(FlagNew)

                Result = True

            Catch ex As Exception

            End Try

            motionFileWriter.Close()

        Catch ex As Exception

        End Try

        Return Result

    End Function

    Public Function SaveAs(ByVal path As String) As Boolean

        ' Path and Name change before saving and stay changed even when Save returns False.
        Me.Path = path

        Return Save()

    End Function

    Public Sub SetFlagNewValue(ByVal value As Boolean)

        FlagNew = value
        ' Sets the property, then patches only the flag byte of the file at Path through the
        ' shared overload, leaving the rest of the file as it is.
        SetFlagNewValue(Path, value)

    End Sub

    Public Overloads Function Equals(value As RmzFile) As Boolean

        ' Compares content through the shared overload below, not references.
        Return Equals(Me, value)

    End Function

    ''' <summary>
    ''' Reads only the flag by skipping the lists; returns False for a missing file, another
    ''' extension, a wrong ID, a version sorting before 1.4 or any read error, since the wrong-ID
    ''' exception is caught below.
    ''' </summary>
    Public Shared Function GetFlagNewValue(ByVal path As String) As Boolean

        GetFlagNewValue = False

        Dim motionFileReader As BinaryReader

        Try
            If Not File.Exists(path) Then
                Return GetFlagNewValue
            End If

            If Not System.IO.Path.GetExtension(path).ToLower.Equals(FILE_EXTENSION) Then
                Return GetFlagNewValue
            End If

            motionFileReader = New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))

            Try
                'Vérification du type de fichier
                If Not motionFileReader.ReadString.Equals(FILE_ID) Then
                    Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)) & ControlChars.NewLine & _
                        ResourceManager.GetText("file_system", "invalid_file_format_info"))
                End If

                'Vérification de la Version du fichier
                If String.Compare(motionFileReader.ReadString, FILE_CURRENT_VERSION) >= 0 Then
                    ' Leaves the reader on the flag, the last field of a 1.4 file.
                    MoveTillVersion1_4(motionFileReader)

                    GetFlagNewValue = motionFileReader.ReadBoolean

                End If
            Catch ex As Exception  'si une erreur se produit

            End Try

            motionFileReader.Close()

        Catch ex As Exception

        End Try

        Return GetFlagNewValue

    End Function

    Public Shared Sub SetFlagNewValue(ByVal path As String, ByVal value As Boolean)

        Try
            If Not File.Exists(path) Then Exit Sub

            If Not System.IO.Path.GetExtension(path).ToLower.Equals(FILE_EXTENSION) Then Exit Sub

            Dim motionFileStream As System.IO.FileStream = New FileStream(path, FileMode.Open, FileAccess.ReadWrite)

            Try
                Dim motionFileReader As BinaryReader = New BinaryReader(motionFileStream)

                'Vérification du type de fichier
                If Not motionFileReader.ReadString.Equals(FILE_ID) Then
                    Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)) & ControlChars.NewLine & _
                        ResourceManager.GetText("file_system", "invalid_file_format_info"))
                End If

                'Vérification de la Version du fichier
                If String.Compare(motionFileReader.ReadString, FILE_CURRENT_VERSION) >= 0 Then
                    ' PosActuelle is the offset of the flag byte; nothing is written when the
                    ' stored flag already equals value.
                    Dim PosActuelle As Long = MoveTillVersion1_4(motionFileReader)

                    Dim CurrentValue As Boolean = motionFileReader.ReadBoolean
                    If Not CurrentValue = value Then
                        ' The bytes after the flag are read and written back after the new flag; a
                        ' Boolean takes one byte either way, so the file length stays the same.
                        Dim TailleRestante As Byte() = motionFileReader.ReadBytes(CInt(motionFileReader.BaseStream.Length - motionFileReader.BaseStream.Position))
                        Dim motionFileWriter As New BinaryWriter(motionFileStream)
                        motionFileWriter.BaseStream.Position = PosActuelle
                        motionFileWriter.Write(value)
                        motionFileWriter.Write(TailleRestante)
                    End If
                End If
            Catch ex As Exception
            End Try
            motionFileStream.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Changes the stored map path in place, only when it equals oldShortPath exactly, since
    ''' String.Equals compares ordinally and case-sensitively.
    ''' </summary>
    Public Shared Sub ReplaceMapFilePath(ByVal path As String, ByVal oldShortPath As String, ByVal newShortPath As String)

        Try
            If Not File.Exists(path) Then Exit Sub

            If Not System.IO.Path.GetExtension(path).ToLower.Equals(FILE_EXTENSION) Then Exit Sub

            Dim motionFileStream As FileStream = New FileStream(path, FileMode.Open, FileAccess.ReadWrite)

            Try
                Dim motionFileReader As BinaryReader = New BinaryReader(motionFileStream)

                'Vérification du type de fichier
                If Not motionFileReader.ReadString.Equals(FILE_ID) Then
                    Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", System.IO.Path.GetFileNameWithoutExtension(path)) & ControlChars.NewLine & _
                        ResourceManager.GetText("file_system", "invalid_file_format_info"))
                End If

                'Vérification de la Version du fichier
                If String.Compare(motionFileReader.ReadString, "1.0") >= 0 Then
                    ' Returns the offset just past the chrono list, where the map path string
                    ' starts.
                    Dim PosActuelle As Long = MoveTillVersion1_0(motionFileReader)

                    Dim CurrentValue As String = motionFileReader.ReadString
                    If CurrentValue.Equals(oldShortPath) Then
                        ' The new string and its length prefix can differ in size from the old
                        ' one, so the rest of the file is held in memory, rewritten after the new
                        ' string, and SetLength drops the leftover bytes: replacing a 10-character
                        ' ASCII path with a 6-character one shrinks the file by 4 bytes.
                        Dim TailleRestante As Byte() = motionFileReader.ReadBytes(CInt(motionFileReader.BaseStream.Length - motionFileReader.BaseStream.Position))
                        Dim motionFileWriter As New BinaryWriter(motionFileStream)
                        motionFileWriter.BaseStream.Position = PosActuelle
                        motionFileWriter.Write(newShortPath)
                        motionFileWriter.Write(TailleRestante)
                        motionFileStream.SetLength(motionFileStream.Position)
                    End If
                End If
            Catch ex As Exception
            End Try
            motionFileStream.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Compares the stored content, the lists through their element comparers and then the tail
    ''' fields; Path, Name, Version and MaxSpeed play no part.
    ''' </summary>
    Public Overloads Shared Function Equals(x As RmzFile, y As RmzFile) As Boolean

        'If both are Nothing or exactly the same instance, return True.
        If x Is Nothing And y Is Nothing Then Return True

        'If one is Nothing but not both, return false.
        If x Is Nothing Or y Is Nothing Then Return False

        'If the content is different
        If Not Enumerable.SequenceEqual(x.MotionList, y.MotionList, New DataAcqEqualityComparer) Then Return False
        If Not Enumerable.SequenceEqual(x.MagneticChronoList, y.MagneticChronoList, New ChronoMeasurementEqualityComparer) Then Return False
        If Not x.MapFilePath.Equals(y.MapFilePath) Then Return False
        If x.ChronoType <> y.ChronoType Then Return False
        If Not x.VideoFilePath.Equals(y.VideoFilePath) Then Return False
        If x.VideoOffset <> y.VideoOffset Then Return False
        If x.FlagNew <> y.FlagNew Then Return False

        'True as last default answer
        Return True

    End Function

    ''' <summary>
    ''' Each MoveTillVersion helper first calls the one for the earlier layout, then skips the
    ''' fields its version added and returns the offset reached; this one stops just before the 1.4
    ''' flag.
    ''' </summary>
    Private Shared Function MoveTillVersion1_4(ByVal motionFileReader As BinaryReader) As Long

        MoveTillVersion1_3(motionFileReader)

        motionFileReader.ReadDouble() 'VideoOffset

        Return motionFileReader.BaseStream.Position

    End Function

    Private Shared Function MoveTillVersion1_3(ByVal motionFileReader As BinaryReader) As Long

        MoveTillVersion1_2(motionFileReader)

        motionFileReader.ReadByte() 'chronoType
        motionFileReader.ReadString() 'videoFilePath

        Return motionFileReader.BaseStream.Position

    End Function

    Private Shared Function MoveTillVersion1_2(ByVal motionFileReader As BinaryReader) As Long

        MoveTillVersion1_0(motionFileReader)

        motionFileReader.ReadString() 'mapFilePath

        Return motionFileReader.BaseStream.Position

    End Function

    ''' <summary>
    ''' Reads every field with the same types Open uses, because the lists carry only counts, and
    ''' returns the offset just past the chrono list.
    ''' </summary>
    Private Shared Function MoveTillVersion1_0(ByVal motionFileReader As BinaryReader) As Long

        Dim nMotionRecords As Integer 'Nb d'enregistrement Mouvement dans le Fichier
        Dim nChronoRecords As Integer 'Nb d'enregistrement Chrono dans le Fichier

        'Lecture de la longueur de la liste 1
        nMotionRecords = motionFileReader.ReadInt32()
        'liste 1 - Read Motion Record list
        For i As Integer = 0 To nMotionRecords - 1
            motionFileReader.ReadUInt32()
            motionFileReader.ReadDouble()
            motionFileReader.ReadDouble()
            motionFileReader.ReadDouble()
            motionFileReader.ReadDouble()
            motionFileReader.ReadInt32()
        Next

        'Lecture de la longueur de la liste 2
        nChronoRecords = motionFileReader.ReadInt32()
        'liste 2
        For i As Integer = 0 To nChronoRecords - 1
            motionFileReader.ReadUInt32()
        Next

        Return motionFileReader.BaseStream.Position

    End Function

#Region "TimestampCorrection Class"

    ''' <summary>
    ''' Pulls each timestamp to a step of 90 to 110 after the previous corrected one; a gap of 400
    ''' or more is kept as it is.
    ''' </summary>
    Private Class TimestampCorrection

        Private _previousTimestamp As UInt32 = 0
        Private _gap As Int32 = 0

        Public Function GetValue(timestamp As UInt32) As UInt32

            If _previousTimestamp > 0 Then

                _gap = CInt(CLng(timestamp) - _previousTimestamp)
                ' With previous 1000: raw 1250 becomes 1110, raw 1050 or anything below 1000
                ' becomes 1090, raw 1500 stays. The corrected value becomes the next reference, so
                ' once a nonzero timestamp is seen the corrected ones strictly increase; a first
                ' value, or any after a 0, passes unchanged.
                If _gap > 110 And _gap < 400 Then
                    timestamp = _previousTimestamp + 110
                ElseIf _gap < 90 Then
                    timestamp = _previousTimestamp + 90
                End If
            End If

            _previousTimestamp = timestamp

            Return timestamp

        End Function

    End Class

#End Region

#Region "AccelGps Class"

    ''' <summary>
    ''' Turns successive speeds into a smoothed acceleration through a FilterLowPass with
    ''' coefficient 12, so each new value weighs 1/12.
    ''' </summary>
    Private Class AccelGps

        Private Const ACCEL_FROM_GPS_SPEED_FILTER_COEF As Integer = 12

        Private _previousTimestamp As UInt32 = 0
        Private _previousSpeed As Double = 0
        Private _accelFromGpsSpeedFilter As New FilterLowPass

        Public Function GetValue(timestamp As UInt32, speed As Double) As Double

            ' Stays 0, leaving the filter untouched, unless the timestamp moved forward and the
            ' previous speed was nonzero; the forward test also keeps the UInt32 subtraction from
            ' underflowing. Speed times 1000/3600 turns km/h into m/s and the gap over 1000 gives
            ' seconds, so timestamps are taken as milliseconds: 36 to 39.6 km/h in 100 gives 10
            ' m/s² before MeterPerSecondToG.
            Dim AccelX As Double = 0

            'http://fr.wikipedia.org/wiki/Mètre_par_seconde_carrée

            If timestamp > _previousTimestamp And Not _previousSpeed = 0 Then

                ' Calcul de l'accélération
                AccelX = Utils.MeterPerSecondToG((speed - _previousSpeed) * 1000 / 3600 / ((timestamp - _previousTimestamp) / 1000))

                ' Filtrage de l'accélération
                AccelX = _accelFromGpsSpeedFilter.Update(AccelX, ACCEL_FROM_GPS_SPEED_FILTER_COEF)

            End If
            ' Stored even when no acceleration was computed, so the next call compares against
            ' this record.
            _previousTimestamp = timestamp
            _previousSpeed = speed

            Return AccelX

        End Function

    End Class

#End Region

End Class
