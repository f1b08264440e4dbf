' Converts a .yzf recording into an ra1 file in two phases: ExportToRa1 first reads every tagged
' record into motion and chrono lists, and only if that whole read succeeds writes them out with a
' header and default trailing fields. Read and write failures are caught; they set the shared
' _lastError message and make the call return False.
Option Compare Text

Imports System.IO

Public Class YzfFile

    ''' <summary>
    ''' Type byte that opens each record; every record, known or not, then has a one-byte payload
    ''' length.
    ''' </summary>
    Private Enum RecordId As Integer
        MOTION_RECORD = &H20
        CHRONO_MAGNETIC_RECORD = &H21
    End Enum

    Private Const CurrentVersion As String = "1.0.0.0"

    'Motion Record
    Private Const MotionRecordAngleMax As Double = 90
    Private Const MotionRecordAccelMax As Double = 2

    Public Const FileExtension As String = ".yzf"

    ''' <summary>
    ''' Cleared at the start of each call and left holding the message of its failure; being Shared,
    ''' it is one value for all callers.
    ''' </summary>
    Private Shared _lastError As String = String.Empty

    Public Shared Function ExportToRa1(ByVal yzfFilePath As String, ByVal ra1FilePath As String) As Boolean

        Dim yzfReader As BinaryReader = Nothing
        Dim ra1Writer As BinaryWriter = Nothing

        Dim Result As Boolean = False

        Dim MotionList As New List(Of DataAcq)
        Dim MagneticChronoList As New List(Of ChronoMeasurement)

        _lastError = String.Empty

        Try
            yzfReader = New BinaryReader(New FileStream(yzfFilePath, FileMode.Open, FileAccess.Read))

            Try
                Dim fileVersion As String = yzfReader.ReadNullTerminatedString
                If String.Compare(fileVersion, CurrentVersion) <= 0 Then

                    ' Records run to the end of the stream; a record cut short throws at its read,
                    ' lands in the Catch with the format message and leaves Result False, so no
                    ' ra1 file is made.
                    While yzfReader.BaseStream.Position < yzfReader.BaseStream.Length

                        Dim newRecordType As Byte = yzfReader.ReadByte()

                        Select Case newRecordType
                            Case RecordId.MOTION_RECORD

                                ' The length is only read to move past it; a motion record is
                                ' decoded with a fixed layout of 4 + 4 + 4 + 2 + 1 + 1 + 1 = 17
                                ' bytes.
                                Dim newDataLen As Byte = yzfReader.ReadByte()

                                Dim MotionRecordTemp As New DataAcq

                                MotionRecordTemp.Timestamp = yzfReader.ReadUInt32()
                                MotionRecordTemp.Coordinate.Longitude = yzfReader.ReadSingle()
                                MotionRecordTemp.Coordinate.Latitude = yzfReader.ReadSingle()
                                MotionRecordTemp.SpeedRaw = yzfReader.ReadUInt16()
                                ' Signed bytes scale linearly so that 127 maps to
                                ' MotionRecordAngleMax: raw 127 gives 90 and raw -64 about -45.4;
                                ' the two acceleration bytes use MotionRecordAccelMax the same
                                ' way, so 127 gives 2.
                                MotionRecordTemp.AngleX = yzfReader.ReadSByte() / (SByte.MaxValue / MotionRecordAngleMax)
                                MotionRecordTemp.AccelRawX = yzfReader.ReadSByte() / (SByte.MaxValue / MotionRecordAccelMax)
                                MotionRecordTemp.AccelY = yzfReader.ReadSByte() / (SByte.MaxValue / MotionRecordAccelMax)

                                MotionList.Add(MotionRecordTemp)

                            Case RecordId.CHRONO_MAGNETIC_RECORD

                                Dim newDataLen As Byte = yzfReader.ReadByte()

                                Dim ChronoRecordTemp As New ChronoMeasurement
                                ChronoRecordTemp.Timestamp = yzfReader.ReadUInt32()

                                MagneticChronoList.Add(ChronoRecordTemp)

                            Case Else
                                Trace.WriteLine("YzfFile.New - Record Id unknow")

                                Dim newDataLen As Byte = yzfReader.ReadByte()

                                ' Record types this code does not know are skipped by their length
                                ' byte instead of ending the read.
                                yzfReader.BaseStream.Position += newDataLen 'pour eviter les AvAddOn si changement
                        End Select

                    End While

                    Result = True

                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", Path.GetFileNameWithoutExtension(yzfFilePath)) & ControlChars.NewLine & _
                        ResourceManager.GetText("file_system", "incorrect_file_version_info")
                End If
            Catch ex As Exception 'si une erreur se produit
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", Path.GetFileNameWithoutExtension(yzfFilePath)) & ControlChars.NewLine & _
                    ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try

            yzfReader.Close()

        Catch ex As Exception 'si une erreur se produit
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", Path.GetFileNameWithoutExtension(yzfFilePath))
        End Try

        ' Writes only after a complete read; Result is reset so that it now reports whether the
        ' write succeeded.
        If Result = True Then
            Result = False

            Try
                ra1Writer = New BinaryWriter(New FileStream(ra1FilePath, FileMode.Create, FileAccess.ReadWrite))

                Try
                    ra1Writer.Write(Ra1File.FileId)
                    ' The header carries the yzf version string, and every motion field except the
                    ' timestamp is narrowed to Single.
                    ra1Writer.Write(CurrentVersion)

                    ra1Writer.Write(MotionList.Count)

                    For Each record As DataAcq In MotionList
                        ra1Writer.Write(record.Timestamp)
                        ra1Writer.Write(CSng(record.Coordinate.Longitude))
                        ra1Writer.Write(CSng(record.Coordinate.Latitude))
                        ra1Writer.Write(CSng(record.SpeedRaw))
                        ra1Writer.Write(CSng(record.AngleX))
                        ra1Writer.Write(CSng(record.AccelRawX))
                        ra1Writer.Write(CSng(record.AccelY))
                    Next

                    ra1Writer.Write(MagneticChronoList.Count)

                    For Each record As ChronoMeasurement In MagneticChronoList
                        ra1Writer.Write(record.Timestamp)
                    Next

                    ' Fills the tail with empty map and video paths, ChronoType.None, a zero
                    ' offset and a flag of True, in the order RmzFile.Save writes its tail.
                    ra1Writer.Write(String.Empty)
                    ra1Writer.Write(CByte(ChronoType.None))
                    ra1Writer.Write(String.Empty)
                    ra1Writer.Write(CDbl(0))
                    ra1Writer.Write(True)

                    Result = True
                Catch ex As Exception 'si une erreur se produit
                    _lastError = ResourceManager.GetText("file_system", "save_file_error_info", Path.GetFileNameWithoutExtension(ra1FilePath)) & ControlChars.NewLine & _
                        ResourceManager.GetText("file_system", "invalid_file_format_info")
                End Try

                ra1Writer.Close()
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "save_file_error_info", Path.GetFileNameWithoutExtension(ra1FilePath))
            End Try
        End If

        Return Result

    End Function

End Class
