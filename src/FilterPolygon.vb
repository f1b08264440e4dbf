' Rounds off sharp corners of a line or ring of GPS coordinates, treating longitude and latitude
' as flat x and y. RoundCorner makes up to LoopMaxCount passes over a working copy, cutting each
' corner whose angle is below AngleMax into two points, and each pass's result is the input of the
' next.
Option Compare Text

Imports Gps

Public Class FilterPolygon

    Private Const DEFAULT_TRACE_FILTER_ANGLE As Double = 178.0

    Public Shared Function RoundCorner(ByVal PolygonPoints As List(Of Gps.GeoCoordinate), _
                                       ByVal LoopMaxCount As Integer, _
                                       Optional ByVal AngleMax As Double = DEFAULT_TRACE_FILTER_ANGLE) As List(Of Gps.GeoCoordinate)

        Dim SharpEdgeFound As Boolean = False
        Dim PolygonClosed As Boolean = False
        Dim IgnorePoints As Integer = 1
        Dim FilteredCoordinatePoints As New List(Of Gps.GeoCoordinate)
        Dim FinalPoints As New List(Of Gps.GeoCoordinate)

        If PolygonPoints Is Nothing Then Return FilteredCoordinatePoints
        If PolygonPoints.Count = 0 Then Return FilteredCoordinatePoints

        FilteredCoordinatePoints.AddRange(PolygonPoints.ToArray())

        ' Equal first and last points mark a closed ring; the repeated point is dropped so the Mod
        ' indexing wraps round the vertices, and it is added back at the end.
        If Not PolygonPoints.Count <= 1 And FilteredCoordinatePoints(0) = FilteredCoordinatePoints(FilteredCoordinatePoints.Count - 1) Then
            PolygonClosed = True
            FilteredCoordinatePoints.RemoveAt(FilteredCoordinatePoints.Count - 1)
        End If

        Do While LoopMaxCount > 0

            ' An open line keeps its end points: the first is added here and the last after the
            ' pass, and IgnorePoints 3 stops i at Count-3 so B visits interior points only. A
            ' closed ring keeps IgnorePoints 1, so every vertex is B once and the result starts at
            ' the old second vertex.
            If Not PolygonClosed Then
                FinalPoints.Add(FilteredCoordinatePoints(0))
                IgnorePoints = 3
            End If

            For i As Integer = 0 To FilteredCoordinatePoints.Count - IgnorePoints

                Dim pointA As Gps.GeoCoordinate = FilteredCoordinatePoints((i + 0) Mod FilteredCoordinatePoints.Count)
                Dim pointB As Gps.GeoCoordinate = FilteredCoordinatePoints((i + 1) Mod FilteredCoordinatePoints.Count)
                Dim pointC As Gps.GeoCoordinate = FilteredCoordinatePoints((i + 2) Mod FilteredCoordinatePoints.Count)

                Dim AB As Double = Math.Sqrt(Math.Pow(pointB.Longitude - pointA.Longitude, 2) + Math.Pow(pointB.Latitude - pointA.Latitude, 2))
                Dim BC As Double = Math.Sqrt(Math.Pow(pointC.Longitude - pointB.Longitude, 2) + Math.Pow(pointC.Latitude - pointB.Latitude, 2))
                Dim CA As Double = Math.Sqrt(Math.Pow(pointA.Longitude - pointC.Longitude, 2) + Math.Pow(pointA.Latitude - pointC.Latitude, 2))

                ' Law of cosines on the three side lengths gives the angle at B. For A(0,0),
                ' B(1,0), C(1,1) the cosine is 0, a right angle, so B is replaced by (0.7,0) and
                ' (1,0.3), each 30% of a side away from B.
                Dim AlFaKashi As Double = RadiansToDegrees(Math.Acos((Math.Pow(AB, 2) + Math.Pow(BC, 2) - Math.Pow(CA, 2)) / (2 * AB * BC)))

                If Math.Abs(AlFaKashi) < AngleMax Then

                    Dim NewPoint1 As Gps.GeoCoordinate
                    NewPoint1.Longitude = pointB.Longitude - ((pointB.Longitude - pointA.Longitude) * 0.3)
                    NewPoint1.Latitude = pointB.Latitude - ((pointB.Latitude - pointA.Latitude) * 0.3)
                    FinalPoints.Add(NewPoint1)


                    Dim NewPoint2 As Gps.GeoCoordinate
                    NewPoint2.Longitude = pointB.Longitude + ((pointC.Longitude - pointB.Longitude) * 0.3)
                    NewPoint2.Latitude = pointB.Latitude + ((pointC.Latitude - pointB.Latitude) * 0.3)
                    FinalPoints.Add(NewPoint2)

                    SharpEdgeFound = True
                Else
                    FinalPoints.Add(pointB)
                End If

            Next

            ' A pass that set SharpEdgeFound replaces the working list with FinalPoints and uses
            ' up one pass; Exit Do is reached only while the flag is still False.
            If SharpEdgeFound = True Then
                If Not PolygonClosed Then
                    FinalPoints.Add(FilteredCoordinatePoints(FilteredCoordinatePoints.Count - 1))
                End If
                FilteredCoordinatePoints.Clear()
                FilteredCoordinatePoints.AddRange(FinalPoints.ToArray())
                FinalPoints.Clear()
                LoopMaxCount -= 1
            Else
                Exit Do
            End If

        Loop

        If PolygonClosed Then
            FilteredCoordinatePoints.Add(FilteredCoordinatePoints(0))
        End If

        Return FilteredCoordinatePoints

    End Function

End Class
