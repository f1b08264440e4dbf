Option Compare Text
Imports System.IO

''' <summary>Class de Map File</summary>
''' <remarks>Les fichiers extension est le nom du fichier ont le même nom</remarks>
Partial Public Class MapFile

    ''' <summary>
    ''' Path's setter forces this extension onto any value it is given, so a stored Path always ends
    ''' in it.
    ''' </summary>
    Public Const FileExtension As String = ".map"

    Private Const FILE_ID As String = "MAP"
    Private Const FILE_CURRENT_VERSION As String = "1.0"

    ''' <summary>
    ''' Search radius in meters for GetCloserMapFile; only files whose center is strictly closer
    ''' than this can be returned.
    ''' </summary>
    Private Const MAP_FIND_CLOSER_DISTANCE As Integer = 1000

    Private _path As String = String.Empty
    Private _name As String = String.Empty
    Private _coordinatesBounds As GeoBounds
    Private _orientation As Integer
    Private _markerGpsList As New List(Of GpsMarker)
    Private _trackWidth As Double
    Private _trackCoordinateList As New List(Of GeoCoordinate)
    Private _markerMagneticCount As Integer = 0
    Private _markerMagneticStartIndex As Integer = 0

    ''' <summary>Renvoi un chemin court ('Carte\Chartres') en fonction du chemin root et absolu passé en argument.</summary>
    ''' <param name="root">'D:\My Files' </param>
    ''' <param name="path">'D:\My Files\Cartes\Chartres.map'</param>
    ''' <returns>'Carte\Chartres'</returns>
    Public Shared Function MakeShortMapFilePath(root As String, path As String) As String
        ' A path outside root yields an empty string rather than an absolute path.
        If path.PathContains(root) Then
            ' Root plus separator is removed first, then the extension, so the result has no
            ' leading separator.
            Return path.ReplaceCaseInsensitive(root & IO.Path.DirectorySeparatorChar, String.Empty).ReplaceCaseInsensitive(MapFile.FileExtension, String.Empty)
        End If
        Return String.Empty
    End Function

    ''' <summary>Renvoi un chemin complet à partir d'un chemin root et court ('Carte\Chartres').</summary>
    ''' <param name="root">'D:\My Files' </param>
    ''' <param name="shortPath">'Carte\Chartres'</param>
    ''' <returns>'D:\My Files\Cartes\Chartres.map'</returns>
    Public Shared Function MakeFullMapFilePath(root As String, shortPath As String) As String
        Try
            ' Invalid characters make Combine throw; an empty string is returned instead of
            ' propagating.
            Return IO.Path.Combine(root, shortPath & MapFile.FileExtension)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>Renvoi le chemin du fichier le plus proche de la position passée en argument (&lt; 1km ex.).</summary>
    Public Shared Function GetCloserMapFile(mapDirectory As String, averageCoordinates As GeoCoordinate) As MapFile
        Dim ClosingFile As String = String.Empty

        Try
            Dim fileDistance As Double = Double.MaxValue                    ' Distance in meters
            ' Subdirectories are included, and every file found is opened to read its bounds, so
            ' cost grows with the whole tree.
            For Each fileName As String In IO.Directory.GetFiles(mapDirectory, "*" & MapFile.FileExtension, IO.SearchOption.AllDirectories)
                Dim currentDistance As Double = Gps.GetDistance(MapFile.GetMapFileAverageCoordinates(fileName), averageCoordinates)

                ' Strict less-than keeps the first file found when two are equally close.
                If currentDistance < fileDistance And currentDistance < MAP_FIND_CLOSER_DISTANCE Then
                    fileDistance = currentDistance
                    ClosingFile = fileName
                End If
            Next
        Catch ex As System.Exception
            ' Any failure, such as a missing directory, discards a candidate already found and
            ' returns Nothing.
            Return Nothing
        End Try

        ' ClosingFile keeps its initial value when no file is within range.
        If ClosingFile Is String.Empty Then
            Return Nothing
        End If

        Return New MapFile(ClosingFile)
    End Function

    ''' <summary>Renvoi le centre du fichier maps passé en argument.</summary>
    Public Shared Function GetMapFileAverageCoordinates(path As String) As GeoCoordinate
        ' Invalid File check
        If path.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then
            Return GeoCoordinate.Empty
        End If

        If Not IO.File.Exists(path) Then
            Return GeoCoordinate.Empty
        End If

        Dim gpsBounds As New GeoBounds
        Try
            Dim reader As New BinaryReader((New FileStream(path, FileMode.Open, FileAccess.Read)))
            Try
                ' Both header strings are read only to move past them; their values are not
                ' checked.
                reader.ReadString.Equals(FILE_ID)
                reader.ReadString.Equals(FILE_CURRENT_VERSION)
                ' Bounds are read in the order Save writes them: North, South, West, East.
                gpsBounds = New GeoBounds(reader.ReadDouble, reader.ReadDouble, reader.ReadDouble, reader.ReadDouble)
            Catch ex As Exception
                ' Format and load errors are only traced, so the center is computed from whatever
                ' bounds were left.
                Trace.WriteLine("Erreur de format du fichier '" & IO.Path.GetFileNameWithoutExtension(path) & "'")
            End Try

            reader.Close()
        Catch ex As Exception
            Trace.WriteLine("Erreur de chargement du fichier '" & IO.Path.GetFileNameWithoutExtension(path) & "'")
        End Try

        ' The first argument is the East/West midpoint and the second is the North/South midpoint;
        ' West 1.40 and East 1.50 give 1.45.
        Return New GeoCoordinate((gpsBounds.East + gpsBounds.West) / 2, (gpsBounds.North + gpsBounds.South) / 2)
    End Function

    Public Sub New()
    End Sub

    ''' <summary>Charge le fichier maps passé en argument, lu dans l'ordre où Save l'écrit.</summary>
    Public Sub New(path As String)
        Dim info As String = "invalid_file_format_info"
        Me.Path = path

        Dim reader As BinaryReader
        Try
            reader = New BinaryReader(New FileStream(Me.Path, FileMode.Open, FileAccess.Read))
        Catch ex As Exception
            Throw New System.Exception(ResourceManager.GetText("file_system", "open_file_error_info", Name))
        End Try

        Try
            If Not reader.ReadString.Equals(FILE_ID) Then Throw New System.Exception
            If String.Compare(reader.ReadString, FILE_CURRENT_VERSION) > 0 Then
                info = "incorrect_file_version_info"
                Throw New System.Exception
            End If

            _coordinatesBounds = New GeoBounds(reader.ReadDouble, reader.ReadDouble, reader.ReadDouble, reader.ReadDouble)
            _orientation = reader.ReadInt32

            ' The name gives back the marker's type and number.
            For i As Integer = 1 To reader.ReadInt32
                _markerGpsList.Add(New GpsMarker(reader.ReadString, New GeoCoordinate(reader.ReadDouble, reader.ReadDouble)))
            Next

            _trackWidth = reader.ReadDouble

            For i As Integer = 1 To reader.ReadInt32
                _trackCoordinateList.Add(New GeoCoordinate(reader.ReadDouble, reader.ReadDouble))
            Next

            _markerMagneticCount = reader.ReadInt32
            _markerMagneticStartIndex = reader.ReadInt32
        Catch ex As Exception
            Throw New System.Exception(ResourceManager.GetText("file_system", "open_file_error_info", Name) & vbNewLine & ResourceManager.GetText("file_system", info))
        Finally
            reader.Close()
        End Try
    End Sub

    ''' <summary>Surveille la suppression ou le déplacement du fichier.</summary>
    Private Sub FileSystemMonitor_Removed(sender As Object, src As String)
        ' src may be a directory, so a file inside a removed folder also loses its path.
        If Path.PathContains(src) Then
            Path = String.Empty
        End If
    End Sub

    ''' <summary>Surveille la suppression ou le déplacement du fichier.</summary>
    Private Sub FileSystemMonitor_Moved(sender As Object, src As String, dst As String)
        If Path.PathContains(src) Then
            ' Replacing the src prefix handles both a moved file and a moved parent folder.
            Path = Path.ReplaceCaseInsensitive(src, dst)
        End If
    End Sub


    ''' <summary>Renvoi ou définit le chemin complet du fichier.</summary>
    Public Property Path As String
        Get
            Return _path
        End Get
        Set(value As String)
            ' The extension is normalized before the comparison, so "a" and "a.map" count as the
            ' same path and raise no event.
            value = IO.Path.ChangeExtension(value, FileExtension)
            If _path.Equals(value) Then Return

            _path = value
            ' Name is updated from the new path before PathChanged, so NameChanged fires first.
            Me.Name = System.IO.Path.GetFileNameWithoutExtension(_path)

            RaiseEvent PathChanged(Me, value)
        End Set
    End Property

    ''' <summary>Renvoi ou définit le nom du fichier.</summary>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            If _name.Equals(value) Then Return

            _name = value
            RaiseEvent NameChanged(Me, value)
        End Set
    End Property

    ''' <summary>Renvoi ou définit les coordonnées bary-centriques du fichier maps.</summary>
    Public ReadOnly Property AverageCoordinates As Gps.GeoCoordinate
        Get
            ' Same midpoint formula as GetMapFileAverageCoordinates, so a loaded object and its
            ' file report the same center.
            Return New GeoCoordinate((Me._coordinatesBounds.East + Me._coordinatesBounds.West) / 2, (Me._coordinatesBounds.North + Me._coordinatesBounds.South) / 2)
        End Get
    End Property

    ''' <summary>Renvoi ou définit l'orientation (magnétique) sous la forme d'un azimuth (degrés 0-359)  d'origine vers l'arrivée.</summary>
    Public Property TrackOrientation As Integer
        Get
            Return _orientation
        End Get
        Set(ByVal value As Integer)
            _orientation = value
        End Set
    End Property

    ''' <summary>Renvoi ou définit la liste des marqueurs gps du fichier maps.</summary>
    Public Property MarkerGpsList As List(Of GpsMarker)
        Get
            ' The sort runs in place on every read, so a list passed to the setter is reordered in
            ' the caller's hands too.
            If _markerGpsList IsNot Nothing Then
                ' Il faut trier les markers en leur nombre car on peut changer l'ordre du ruban
                _markerGpsList.Sort(Function(x, y) x.Number - y.Number)
            End If

            Return _markerGpsList
        End Get
        Set(ByVal value As List(Of GpsMarker))
            ' The list is stored by reference, not copied.
            _markerGpsList = value
        End Set
    End Property

    ''' <summary>Renvoi ou définit la largeur de la trace gpx (en mètre) passée en argument.</summary>
    Public Property TrackWidth As Double
        Get
            Return _trackWidth
        End Get
        Set(ByVal value As Double)
            _trackWidth = value
        End Set
    End Property

    ''' <summary>Renvoi ou définit la liste des coordonnées d'un parcours Gps.</summary>
    Public Property TrackCoordinateList As List(Of GeoCoordinate)
        Get
            ' Il faut isoler l'objet, retourner une copie...
            Return New List(Of GeoCoordinate)(_trackCoordinateList)
        End Get
        Set(value As List(Of GeoCoordinate))
            ' Copie elle aussi ; les limites suivent le nouveau parcours.
            _trackCoordinateList = New List(Of GeoCoordinate)(value)
            _coordinatesBounds = New GeoBounds(_trackCoordinateList)
        End Set
    End Property

    ''' <summary>Renvoi ou définit le nombre de points absolus du fichier maps.</summary>
    Public Property MarkerMagneticCount As Integer
        Get
            Return _markerMagneticCount
        End Get
        Set(value As Integer)
            _markerMagneticCount = value
        End Set
    End Property

    ''' <summary>Renvoi ou définit le premier point absolus du fichier maps.</summary>
    Public Property MarkerMagneticStartIndex As Integer
        Get
            Return _markerMagneticStartIndex
        End Get
        Set(value As Integer)
            ' Clamped to the range -1 to MarkerMagneticCount - 1: with a count of 5, a value of 9
            ' becomes 4; with a count of 0, any value becomes -1. The count must be set first, and
            ' lowering it later does not re-clamp.
            _markerMagneticStartIndex = Math.Max(-1, Math.Min(_markerMagneticCount - 1, value))
        End Set
    End Property

    ''' <summary>Renvoi les limites du parcours gpx.</summary>
    Public ReadOnly Property TrackCoordinateBounds As Gps.GeoBounds
        Get
            Return _coordinatesBounds
        End Get
    End Property


    ''' <summary>Enregistrement le fichier Maps.</summary>
    Public Sub Save()
        ' Invalid File check
        If Path.IndexOfAny(IO.Path.GetInvalidPathChars) >= 0 Then
            ' Returns without writing and without raising an error.
            Return
        End If

        ' File existing check : REAL WRITABLE STATE
        If IO.File.Exists(Path) Then
            Dim file As New IO.FileInfo(Path)
            ' A read-only file fails at once instead of going through the retries.
            If file.IsReadOnly Then
                Throw New System.Exception(ResourceManager.GetText("file_system", "save_file_error_info", Name) & vbNewLine & ResourceManager.GetText("file_system", "file_is_read_only_info"))
            End If
        End If

        ' Enregistrement
        ' Utilisation d'un FileStream : problème de droit d'accès avec SaveFile.filename et SaveFile.OpenFile (bien que celui ci soit ouvert en écriture)
        Dim retryCount As Integer = 2
        ' Gives three attempts in total, 10 ms apart, before giving up.
        While True
            Try
                ' FileMode.Create truncates an existing file, so a failed attempt can leave a
                ' partial file.
                Dim fileWriter As New BinaryWriter(New FileStream(Path, FileMode.Create, FileAccess.ReadWrite))

                Try
                    ' Field order here is the file format; GetMapFileAverageCoordinates reads up
                    ' to the four bounds and depends on it.
                    fileWriter.Write(FILE_ID)
                    fileWriter.Write(FILE_CURRENT_VERSION)
                    fileWriter.Write(_coordinatesBounds.North)
                    fileWriter.Write(_coordinatesBounds.South)
                    fileWriter.Write(_coordinatesBounds.West)
                    fileWriter.Write(_coordinatesBounds.East)
                    fileWriter.Write(_orientation)

                    ' Each marker stores only its name, longitude and latitude; its Number is not
                    ' written.
                    fileWriter.Write(_markerGpsList.Count)
                    For Each markerGps As GpsMarker In _markerGpsList
                        fileWriter.Write(markerGps.Name)
                        fileWriter.Write(markerGps.Coordinate.Longitude)
                        fileWriter.Write(markerGps.Coordinate.Latitude)
                    Next

                    fileWriter.Write(_trackWidth)

                    fileWriter.Write(_trackCoordinateList.Count)
                    For Each coordinate As GeoCoordinate In _trackCoordinateList
                        fileWriter.Write(coordinate.Longitude)
                        fileWriter.Write(coordinate.Latitude)
                    Next

                    ' Count is written before the start index because the start index setter
                    ' clamps against the count.
                    fileWriter.Write(MarkerMagneticCount)
                    fileWriter.Write(MarkerMagneticStartIndex)

                Catch ex As Exception
                    fileWriter.Close()
                    ' This exception is caught by the outer handler, so it is retried like any
                    ' other failure and finally replaced by the general save message.
                    Throw New System.Exception(ResourceManager.GetText("file_system", "save_file_error_info", Name) & vbNewLine & ResourceManager.GetText("file_system", "invalid_file_format_info"))
                End Try

                fileWriter.Close()
                Exit While

            Catch ex As System.Exception
                If retryCount = 0 Then
                    Throw New System.Exception(ResourceManager.GetText("file_system", "save_file_error_info", Name))
                End If
                retryCount -= 1
                Threading.Thread.Sleep(10)
            End Try
        End While
    End Sub

    ''' <summary>Enregistrement le fichier Maps sous un nouveau nom et un nouveau emplacement.</summary>
    ''' <param name="FilePath">Nouveaue fichier path.</param>
    Public Sub SaveAs(FilePath As String)
        ' The new path and its events apply even if Save then throws.
        Me.Path = FilePath
        Me.Save()
    End Sub

    ''' <summary>Teste que la valeur passée en argument soit identique aux données de la class.</summary>
    ''' <param name="value">Class MapDatas à tester</param>
    Public Overloads Function Equals(ByVal value As MapFile) As Boolean
        Return MapFile.Equals(Me, value)
    End Function

    ''' <summary>Teste que deux class MapDatas soient identiques.</summary>
    ''' <param name="x">Class MapDatas à tester.</param>
    ''' <param name="y">Class MapDatas à tester.</param>
    Public Overloads Shared Function Equals(ByVal x As MapFile, ByVal y As MapFile) As Boolean
        ' Path, name and bounds are not compared, so two files at different locations with the
        ' same content are equal.
        If x Is Nothing And y Is Nothing Then Return True
        If x Is Nothing Or y Is Nothing Then Return False
        If x.TrackWidth <> y.TrackWidth Then Return False
        If x.TrackOrientation <> y.TrackOrientation Then Return False

        If x.MarkerMagneticCount <> y.MarkerMagneticCount Then Return False
        If x.MarkerMagneticStartIndex <> y.MarkerMagneticStartIndex Then Return False
        If Not x.TrackCoordinateList.SequenceEqual(y.TrackCoordinateList, New GeoCoordinateEqualityComparer()) Then Return False
        ' Reading MarkerGpsList sorts both lists by Number, so insertion order does not matter.
        If Not x.MarkerGpsList.SequenceEqual(y.MarkerGpsList, New GpsMarkerEqualityComparer) Then Return False

        Return True
    End Function

#Region " Events "

    Public Event PathChanged(sender As Object, value As String)
    Public Event NameChanged(sender As Object, value As String)

#End Region


End Class
