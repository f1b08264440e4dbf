Imports System.IO
Imports Gps

''' <summary>
''' Line-based reader: each tag it looks for must stand at the start of its own trimmed line.
''' </summary>
Public Class KmlFile
    Public Const FileExtension As String = ".kml"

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

    Public ReadOnly Property MarkerList As List(Of GpsMarker)
        Get
            Return mMarkerList
        End Get
    End Property

    Public ReadOnly Property TraceList As List(Of KmlTrace)
        Get
            Return mTraceList
        End Get
    End Property

    Private mMarkerList As List(Of GpsMarker)
    Private mTraceList As List(Of KmlTrace)
    Public Name As String
    Public Path As String

    Public Sub New(ByVal FileName As String)
        Dim Line As String
        Dim StreamFile As StreamReader
        Dim Found As KmlMarker
        Dim FoundTrace As KmlTrace

        mMarkerList = New List(Of GpsMarker)
        mTraceList = New List(Of KmlTrace)

        Name = String.Empty
        Path = String.Empty

        Path = FileName
        Name = System.IO.Path.GetFileNameWithoutExtension(FileName)

        mMarkerList.Clear()
        mTraceList.Clear()

        StreamFile = New StreamReader(New FileStream(FileName, FileMode.Open, FileAccess.Read))

        While Not StreamFile.EndOfStream
            Line = StreamFile.ReadLine().Trim()

            ' Exact match, so a Placemark tag carrying attributes is not recognised.
            If Line.Equals(PLACEMARK_START) Then
                Dim Name As String = String.Empty

                ' FindName reads forward to the first name line, which may belong to a later
                ' element if this placemark has none.
                If FindName(StreamFile, Name) Then
                    ' Placemarks with an empty name are skipped.
                    If Name.Length > 0 Then
                        ' Nothing here looks for the Placemark end tag; the scan goes on until a
                        ' Point or LineString yields coordinates.
                        While Not StreamFile.EndOfStream
                            Line = StreamFile.ReadLine().Trim()

                            If Line.Equals(POINT_START) Then
                                Found = New KmlMarker

                                Found.Name = Name
                                If FindCoordinate(StreamFile, Found.Coordinate) Then
                                    mMarkerList.Add(New GpsMarker(Found.Name, Found.Coordinate))
                                    Exit While
                                End If
                            ElseIf Line.Equals(LINESTRING_START) Then
                                FoundTrace = New KmlTrace

                                FoundTrace.Name = Name
                                If FindCoordinates(StreamFile, FoundTrace.CoordinateList) Then
                                    mTraceList.Add(FoundTrace)
                                    Exit While
                                End If
                            End If
                        End While
                    End If
                End If
            End If
        End While

        StreamFile.Close()
    End Sub

    Private Function FindName(ByVal StreamFile As StreamReader, ByRef Name As String) As Boolean
        FindName = False

        Dim Line As String = String.Empty
        While Not StreamFile.EndOfStream
            Line = StreamFile.ReadLine.Trim()

            'Début du Point trouvé
            If Line.StartsWith(NAME_START) Then
                Dim End_Position As Integer

                End_Position = Line.IndexOf(NAME_END)
                If (End_Position <> -1) Then
                    ' For "<name>Home</name>", End_Position is 10, so the length is 10 - 6 = 4 and
                    ' the result is "Home".
                    Name = Line.Substring(NAME_START.Length, End_Position - NAME_START.Length)
                    Return True
                End If
            End If
        End While
    End Function

    Private Function FindCoordinate(ByVal StreamFile As StreamReader, ByRef Coordinate As GeoCoordinate) As Boolean
        Dim Line As String = String.Empty

        While Not StreamFile.EndOfStream
            Line = StreamFile.ReadLine.Trim()

            'Début du Point trouvé
            If Line.StartsWith(COORDINATES_START) Then
                Dim End_Position As Integer

                End_Position = Line.IndexOf(COORDINATES_END)
                If (End_Position <> -1) Then
                    Dim CoordinateValue As String = Line.Substring(COORDINATES_START.Length, End_Position - COORDINATES_START.Length)
                    Dim Coordinates() As String

                    ' KML order is longitude,latitude[,altitude]; altitude is ignored.
                    Coordinates = CoordinateValue.Split(","c)
                    ' A line that fails to parse is skipped and the search continues, so False is
                    ' returned only at end of stream.
                    Try
                        ' Single precision keeps about seven significant digits in total.
                        Coordinate.Longitude = Convert.ToSingle(Coordinates(0), Globalization.CultureInfo.InvariantCulture)
                        Coordinate.Latitude = Convert.ToSingle(Coordinates(1), Globalization.CultureInfo.InvariantCulture)

                        FindCoordinate = True
                        Exit While
                    Catch ex As Exception

                    End Try
                End If
            End If
        End While
    End Function

    Private Function FindCoordinates(ByVal StreamFile As StreamReader, ByRef Coordinates As List(Of GeoCoordinate)) As Boolean
        Dim Line As String = String.Empty

        Coordinates.Clear()
        Dim Lat_Lon() As String
        Dim Lat_Lon_Alt As String
        Dim Coordinate() As String
        Dim An_GeoCoordinate As GeoCoordinate

        While Not StreamFile.EndOfStream
            Line = StreamFile.ReadLine.Trim()

            'Début du Point trouvé
            If Line.Equals(COORDINATES_START) Then
                While Not StreamFile.EndOfStream
                    Line = StreamFile.ReadLine.Trim()

                    If Line.Equals(COORDINATES_END) Then Exit While

                    ' Several space-separated tuples may share one line.
                    Lat_Lon = Line.Split(" "c)

                    For Each Lat_Lon_Alt In Lat_Lon
                        Coordinate = Lat_Lon_Alt.Split(","c)

                        ' There is no Try here, so a malformed tuple throws out of the
                        ' constructor.
                        An_GeoCoordinate.Longitude = Convert.ToSingle(Coordinate(0), Globalization.CultureInfo.InvariantCulture)
                        An_GeoCoordinate.Latitude = Convert.ToSingle(Coordinate(1), Globalization.CultureInfo.InvariantCulture)

                        Coordinates.Add(An_GeoCoordinate)
                    Next
                End While

                ' Returns True even when no tuple was read, so an empty trace is still added.
                Return True
            End If
        End While

        Return False
    End Function
End Class

Public Class KmlMarker
    Public Name As String
    Public Coordinate As GeoCoordinate
End Class

Public Class KmlTrace
    Public Name As String
    Public CoordinateList As List(Of GeoCoordinate)
    Public Sub New()
        CoordinateList = New List(Of GeoCoordinate)
    End Sub
    Public Sub Clear()
        Name = String.Empty
        CoordinateList.Clear()
    End Sub
End Class
