' Parses an RMO recording, a stream of tagged records, into motion samples and magnetic chrono
' timestamps. The path constructor reads record after record until the end of the stream and picks
' each layout by its leading id byte. An unknown id or a truncated record stops the parse but
' keeps the records already added, while a failure to open the file raises an exception.
Option Compare Text

Imports System.IO
Imports System.Collections.Generic
Imports Matrix


Public Class RmoFile

#Region "Members"
    ''' <summary>
    ''' Each record starts with one of these id bytes, which fixes how many bytes follow: 16 for a
    ''' motion, 4 for a chrono.
    ''' </summary>
    Private Enum RecordId As Integer
        MOTION_RECORD = &H84
        CHRONO_MAGNETIC_RECORD = &H86
    End Enum
    Public Const FileExtension As String = ".rmo"
    Private _path As String = String.Empty
    Private _motionList As New List(Of DataAcq)
    Private _chronoMagneticList As New List(Of ChronoMeasurement)
#End Region ' Members

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Path is set first so that Name can appear in the open error message.
    ''' </summary>
    Public Sub New(path As String)
        Dim binaryReader As IO.BinaryReader
        Dim motion As DataAcq
        Dim chrono As ChronoMeasurement

        ' Path and Name
        Me.Path = path


        ' Inits
        MotionList.Clear()
        ChronoMagneticList.Clear()

        Try
            ' File open
            binaryReader = New System.IO.BinaryReader(New System.IO.FileStream(path, FileMode.Open, FileAccess.Read))
            Try

                ' Each pass reads one id byte and its record; reading stops at the end of the
                ' stream or at the first exception.
                While binaryReader.BaseStream.Position < binaryReader.BaseStream.Length

                    Select Case binaryReader.ReadByte()
                        Case RecordId.MOTION_RECORD
                            motion = New DataAcq
                            ' Reading data.
                            motion.Timestamp = binaryReader.ReadUInt32()

                            motion.Coordinate.Longitude() = binaryReader.ReadSingle()
                            motion.Coordinate.Latitude() = binaryReader.ReadSingle()

                            ' Speed is stored as a whole UInt16, from 0 to 65535.
                            motion.SpeedRaw = binaryReader.ReadUInt16()

                            ' Stored in hundredths as a signed byte, so -25 becomes -0.25, within
                            ' -1.28 to 1.27.
                            motion.AccelRawX = binaryReader.ReadSByte() / 100

                            motion.AngleX = binaryReader.ReadSByte()
                            ' A motion is added only after all its fields were read, so a record
                            ' cut short by the end of the file is dropped.
                            MotionList.Add(motion)

                        Case RecordId.CHRONO_MAGNETIC_RECORD
                            chrono = New ChronoMeasurement
                            chrono.Timestamp = binaryReader.ReadUInt32()
                            ChronoMagneticList.Add(chrono)

                        ' The length of an unknown record cannot be known, so the throw ends the
                        ' loop and the inner catch keeps what was read so far.
                        Case Else
                            Trace.WriteLine("RmoFile.New - Record Id unknow")
                            ' Error handling
                            Throw New Exception
                    End Select
                End While


            Catch ex As Exception
                Trace.WriteLine("RmoFile.New - File size error")
            End Try
            ' File close
            binaryReader.Close()
        Catch ex As Exception
            ' An open failure surfaces as an exception with the localized open error and the file
            ' name.
            Throw New Exception(ResourceManager.GetText("file_system", "open_file_error_info", Me.Name))
        End Try
    End Sub

#End Region ' Constructors

#Region "Properties"

    Public ReadOnly Property Name() As String
        Get
            Return System.IO.Path.GetFileNameWithoutExtension(Me.Path)
        End Get
    End Property

    Public Property Path() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            _path = value
        End Set
    End Property

    Public Property MotionList() As List(Of DataAcq)
        Get
            Return _motionList
        End Get
        Set(ByVal value As List(Of DataAcq))
            _motionList = value
        End Set
    End Property

    Public Property ChronoMagneticList() As List(Of ChronoMeasurement)
        Get
            Return _chronoMagneticList
        End Get
        Set(ByVal value As List(Of ChronoMeasurement))
            _chronoMagneticList = value
        End Set
    End Property

#End Region ' Properties

End Class
