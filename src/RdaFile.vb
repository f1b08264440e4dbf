' Converts an RDA recording into an RA1 file. ExportToRa1 reads the RDA version, a six-byte start
' time, a map name and the rest of the file as video data, and resolves the map name through
' GetMapFilePath. Only after the whole read succeeds does it create the target and write the
' version-2 RA1 layout. Failures are recorded in the shared _lastError.
Option Compare Text

Imports Matrix

Public Class RdaFile

#Region "Members"

    Private Const CurrentVersion As String = "1.0.0.0"
    Public Const FileExtension As String = ".rda"

    Private Shared _lastError As String = String.Empty

#End Region ' Members

#Region "Methods"

    ''' <summary>
    ''' Returns False with _lastError set when either the read or the write fails. The target file
    ''' is not created or truncated unless the source was read completely.
    ''' </summary>
    Public Shared Function ExportToRa1(ByVal rdaFilePath As String, ByVal ra1FilePath As String) As Boolean
        Dim brRda As System.IO.BinaryReader = Nothing
        Dim bwRa1 As System.IO.BinaryWriter = Nothing
        Dim result As Boolean = False

        ' Rda contents.
        Dim startTime As Byte() = New Byte() {}
        Dim mapFilePath As String = ""
        Dim videoData As Byte() = New Byte() {}

        _lastError = String.Empty

        Try
            brRda = New IO.BinaryReader(New IO.FileStream(rdaFilePath, IO.FileMode.Open, IO.FileAccess.Read))
            Try
                ' Version read
                Dim version As String = brRda.ReadNullTerminatedString

                ' Incorrect version
                If String.Compare(version, CurrentVersion) > 0 Then
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath)) + vbNewLine + ResourceManager.GetText("file_system", "incorrect_file_version_info")
                    Exit Try
                End If

                ' Reading data.
                startTime = brRda.ReadBytes(6)
                ' An exception from the map folder search also lands in the catch below and is
                ' reported as an invalid format.
                mapFilePath = GetMapFilePath(brRda.ReadNullTerminatedString)
                videoData = brRda.ReadBytes(brRda.BaseStream.Length - brRda.BaseStream.Position)
                result = True

            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath)) + vbNewLine + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            brRda.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath))
        End Try

        ' Error ?
        If Not result Then
            Return result
        End If

        Try
            bwRa1 = New IO.BinaryWriter(New IO.FileStream(ra1FilePath, IO.FileMode.Create, IO.FileAccess.ReadWrite))

            Try
                ' File1.1: Write version
                bwRa1.Write(Ra1File.FileId)
                ' The version-2 layout below is the one Ra1File_v2 reads back.
                bwRa1.Write(Ra1File_v2.CurrentVersion)
                ' After id and version come this True flag, then the map path and an empty string
                ' as length-prefixed strings, a four-byte 0.0 Single, and the raw start time and
                ' video bytes.
                bwRa1.Write(True)

                ' File1.2: Write data
                bwRa1.Write(mapFilePath)
                bwRa1.Write(String.Empty)
                bwRa1.Write(0.0F)
                bwRa1.Write(startTime)
                bwRa1.Write(videoData)

                result = True
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(ra1FilePath)) + vbNewLine + ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            bwRa1.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(ra1FilePath))
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Searches the map folder and all its subfolders. Exactly one match returns its path relative
    ''' to that folder without the map extension, so Region\Track with the extension gives
    ''' Region\Track; no match or several matches give an empty string.
    ''' </summary>
    Private Shared Function GetMapFilePath(ByVal mapName As String) As String
        Dim files As String() = System.IO.Directory.GetFiles(GlobalDefinition.MAP_PATH, mapName + MapFile.FileExtension, IO.SearchOption.AllDirectories)

        If (files.Count = 1) Then
            Return files(0).Replace(GlobalDefinition.MAP_PATH + IO.Path.DirectorySeparatorChar, String.Empty).Replace(MapFile.FileExtension, String.Empty)
        Else
            Return String.Empty
        End If
    End Function

#End Region ' Methods

End Class
