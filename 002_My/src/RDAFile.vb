Option Compare Text

Public Class RdaFile
    Const CurrentVersion As String = "1.0.0.0"
    Public Const FileExtension As String = ".rda"

    Private Shared _lastError As String = String.Empty

    ''' <summary>
    ''' Reads the whole source file first. The output file is only created if that read succeeded,
    ''' so a bad source never leaves a partial output file.
    ''' </summary>
    Public Shared Function ExportToRa1(rdaFilePath As String, ra1FilePath As String) As Boolean
        Dim rdaReader As IO.BinaryReader = Nothing
        Dim ra1Writer As IO.BinaryWriter = Nothing
        Dim success As Boolean = False
        Dim mondeo1ModeSwitchState() As Byte = {}
        Dim mapPath As String = ""
        Dim navData() As Byte = {}

        _lastError = String.Empty

        Try
            rdaReader = New IO.BinaryReader(New IO.FileStream(rdaFilePath, IO.FileMode.Open, IO.FileAccess.Read))
            Try
                Dim version As String = rdaReader.ReadNullTerminatedString()
                ' Accepts any version that sorts at or before CurrentVersion. The comparison is
                ' done on the strings, not on version numbers.
                If String.Compare(version, CurrentVersion) <= 0 Then
                    ' Source layout: a null-terminated version, 6 mode-switch bytes, a
                    ' null-terminated map name, then navigation data up to the end of the file.
                    mondeo1ModeSwitchState = rdaReader.ReadBytes(6)
                    mapPath = GetMapFilePath(rdaReader.ReadNullTerminatedString())
                    navData = rdaReader.ReadBytes(CInt(rdaReader.BaseStream.Length - rdaReader.BaseStream.Position))
                    success = True
                Else
                    _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath)) + vbCrLf +
                        ResourceManager.GetText("file_system", "incorrect_file_version_info")
                End If
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath)) + vbCrLf +
                    ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            rdaReader.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "open_file_error_info", IO.Path.GetFileNameWithoutExtension(rdaFilePath))
        End Try

        If success = False Then
            Return success
        End If

        Try
            ' FileMode.Create replaces any existing file at this path.
            ra1Writer = New IO.BinaryWriter(New IO.FileStream(ra1FilePath, IO.FileMode.Create, IO.FileAccess.ReadWrite))
            Try
                ' Output uses the version 2 layout. It is marked as a new track, with the found
                ' map path, no video and a zero offset. The 6 state bytes and the navigation data
                ' form the trailing part that Ra1File_v2 carries through unchanged.
                ra1Writer.Write("RA1")
                ra1Writer.Write(Ra1File_v2.CurrentVersion)
                ra1Writer.Write(True)
                ra1Writer.Write(mapPath)
                ra1Writer.Write(String.Empty)
                ra1Writer.Write(CSng(0.0))
                ra1Writer.Write(mondeo1ModeSwitchState)
                ra1Writer.Write(navData)
                success = True
            Catch ex As Exception
                _lastError = ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(ra1FilePath)) + vbCrLf +
                    ResourceManager.GetText("file_system", "invalid_file_format_info")
            End Try
            ra1Writer.Close()
        Catch ex As Exception
            _lastError = ResourceManager.GetText("file_system", "save_file_error_info", IO.Path.GetFileNameWithoutExtension(ra1FilePath))
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Searches all subfolders of MAP_PATH. It returns a result only when exactly one file matches,
    ''' and returns an empty string when there are none or several. The result is relative to
    ''' MAP_PATH without the extension. For example, with MAP_PATH "C:\maps", the file
    ''' "C:\maps\city\town.map" gives "city\town".
    ''' </summary>
    Private Shared Function GetMapFilePath(mapName As String) As String
        Dim fileNames() = IO.Directory.GetFiles(GlobalDefinition.MAP_PATH, mapName + ".map", IO.SearchOption.AllDirectories)
        If fileNames.Count = 1 Then
            Return fileNames(0).Replace(GlobalDefinition.MAP_PATH + IO.Path.DirectorySeparatorChar, String.Empty).Replace(".map", String.Empty)
        End If
        Return String.Empty
    End Function
End Class
