''' <summary>
''' Reads a KML file line by line by matching trimmed lines against literal tags, without an XML
''' parser, and collects named placemarks as point markers or line traces. The constructor finds
''' each placemark start, calls FindName, then looks for a Point or LineString tag and passes the
''' same reader to FindCoordinate or FindCoordinates. Every helper advances that one shared
''' StreamReader, so lines consumed by one step are gone for the next. Coordinates are read
''' longitude first with invariant-culture parsing.
''' </summary>
Public Class KmlFile
    Public Const FileExtension As String = ".kml"

    ''' <summary>
    ''' Matches are exact on trimmed lines, so a tag with attributes, such as a placemark with an
    ''' id, or a tag sharing its line with other text does not match.
    ''' </summary>
    Private Const PLACEMARK_START As String = "<Placemark>"
    Private Const PLACEMARK_END As String = "</Placemark>"

    Private Const POINT_START As String = "<Point>"
    Private Const POINT_END As String = "</Point>"

    Private Const LINESTRING_START As String = "<LineString>"
    Private Const LINESTRING_END As String = "</LineString>"

    Private Const NAME_START As String = "<name>"
    Private Const NAME_END As String = "</name>"

    Private Const COORDINATES_START As String = "<coordinates>"
    Private Const COORDINATES_END As String = "</coordinates>"

    Private mMarkerList As New List(Of GpsMarker)
    Private mTraceList As New List(Of KmlTrace)

    ''' <summary>
    ''' Returns the list itself, so callers' changes affect this object.
    ''' </summary>
    Public ReadOnly Property MarkerList() As List(Of GpsMarker)
        Get
            Return mMarkerList
        End Get
    End Property

    Public ReadOnly Property TraceList() As List(Of KmlTrace)
        Get
            Return mTraceList
        End Get
    End Property

    Public Name As String = String.Empty
    Public Path As String = String.Empty


    'Charge un fichier Kml existant
    Public Sub New(ByVal FileName As String)
        Path = FileName

        ' For example, "trips/alps.kml" gives Path "trips/alps.kml" and Name "alps".
        Name = IO.Path.GetFileNameWithoutExtension(FileName)

        'S'il y a déjà des marqueurs dans ce fichier, on les supprime
        mMarkerList.Clear()
        mTraceList.Clear()

        Dim CurrentLine As String
        Dim StreamFile As New IO.StreamReader(New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read))

        Do While StreamFile.EndOfStream = False
            CurrentLine = StreamFile.ReadLine.Trim
            If CurrentLine.Equals(PLACEMARK_START) Then 'Une nouvel objet Kml
                Dim Name As String = String.Empty
                ' A placemark whose name is missing or empty is skipped, and the outer loop goes
                ' on searching for the next placemark start.
                If FindName(StreamFile, Name) AndAlso Name.Length > 0 Then
                    'Le endroit a un nom, on peut lire la coordonnée
                    Do While StreamFile.EndOfStream = False
                        CurrentLine = StreamFile.ReadLine.Trim
                        ' A placemark with neither a point nor a line, such as a polygon, ends here.
                        If CurrentLine.Equals(PLACEMARK_END) Then Exit Do

                        If CurrentLine.Equals(POINT_START) Then 'Cette objet est un marqueur
                            ' KmlMarker only carries the name and coordinate until they are copied
                            ' into a GpsMarker.
                            Dim Marker As New KmlMarker
                            Marker.Name = Name

                            ' On success the inner loop ends and scanning resumes after the
                            ' coordinates line.
                            If FindCoordinate(StreamFile, Marker.Coordinate) Then
                                mMarkerList.Add(New GpsMarker(Marker.Name, Marker.Coordinate))
                                Exit Do
                            End If

                        ElseIf CurrentLine.Equals(LINESTRING_START) Then 'Trace
                            Dim Trace As New KmlTrace
                            Trace.Name = Name
                            If FindCoordinates(StreamFile, Trace.CoordinateList) Then
                                mTraceList.Add(Trace)
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End If
        Loop

        StreamFile.Close()
    End Sub

    ''' <summary>
    ''' Takes the text between the name tags on one line. For "&lt;name&gt;Home&lt;/name&gt;", Pos
    ''' is 10, so Substring(6, 4) gives "Home". A name split over lines is not found, and it returns
    ''' False at end of stream.
    ''' </summary>
    Private Function FindName(ByVal StreamFile As IO.StreamReader, ByRef Name As String) As Boolean

        Dim CurrentLine As String = String.Empty
        Do While StreamFile.EndOfStream = False
            CurrentLine = StreamFile.ReadLine.Trim
            If CurrentLine.StartsWith(NAME_START) Then
                Dim Pos As Integer = CurrentLine.IndexOf(NAME_END)
                If Pos <> -1 Then
                    Name = CurrentLine.Substring(NAME_START.Length, Pos - NAME_START.Length)
                    Return True
                End If
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Expects one line such as "&lt;coordinates&gt;6.5,45.9,0&lt;/coordinates&gt;", which gives
    ''' longitude 6.5 and latitude 45.9, with any altitude ignored. A value that fails to parse is
    ''' swallowed and the search continues on later lines.
    ''' </summary>
    Private Function FindCoordinate(ByVal StreamFile As IO.StreamReader, ByRef Coordinate As Gps.GeoCoordinate) As Boolean

        Dim CurrentLine As String = String.Empty
        Do While StreamFile.EndOfStream = False
            'Doit avoir le format sous la forme <Coordinates>
            CurrentLine = StreamFile.ReadLine.Trim
            If CurrentLine.StartsWith(COORDINATES_START) Then
                Dim Pos As Integer = CurrentLine.IndexOf(COORDINATES_END)
                If Pos <> -1 Then
                    Dim Coordinates As String = CurrentLine.Substring(COORDINATES_START.Length, Pos - COORDINATES_START.Length)
                    Dim Array() As String = Coordinates.Split(","c)
                    Try
                        'Les coordonnées sont toujours sous la forme anglaise
                        Coordinate.Longitude = Convert.ToSingle(Array(0), System.Globalization.CultureInfo.InvariantCulture)
                        Coordinate.Latitude = Convert.ToSingle(Array(1), System.Globalization.CultureInfo.InvariantCulture)
                        Return True
                    Catch ex As Exception

                    End Try
                End If
            End If
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Expects the coordinates tags each alone on a line, with space-separated "lon,lat[,alt]"
    ''' tuples between them. The list is cleared first, and it returns True once the opening tag is
    ''' seen, even if no points follow. A bad number raises here, with no catch, out of the
    ''' constructor.
    ''' </summary>
    Private Function FindCoordinates(ByVal StreamFile As IO.StreamReader, ByRef Coordinates As List(Of Gps.GeoCoordinate)) As Boolean
        Dim CurrentLine As String = String.Empty
        Coordinates.Clear()

        Dim Array(), Items() As String
        Dim Coordinate As New Gps.GeoCoordinate
        While StreamFile.EndOfStream = False
            'Doit avoir le format sous la forme <Coordinates>
            CurrentLine = StreamFile.ReadLine.Trim
            If CurrentLine.Equals(COORDINATES_START) Then
                While StreamFile.EndOfStream = False
                    CurrentLine = StreamFile.ReadLine.Trim
                    'A la fin de la trace
                    If CurrentLine.Equals(COORDINATES_END) Then Exit While

                    ' For example, "1.5,2.5,0 3.0,4.0,0" adds the points (1.5, 2.5) and (3.0,
                    ' 4.0).
                    Array = CurrentLine.Split(" "c)
                    For Each Item In Array
                        Items = Item.Split(","c)
                        Coordinate.Longitude = Convert.ToSingle(Items(0), System.Globalization.CultureInfo.InvariantCulture)
                        Coordinate.Latitude = Convert.ToSingle(Items(1), System.Globalization.CultureInfo.InvariantCulture)
                        Coordinates.Add(Coordinate)
                    Next
                End While
                Return True
            End If
        End While
        Return False
    End Function
End Class
