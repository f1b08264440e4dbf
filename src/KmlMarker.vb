''' <summary>
''' Temporarily holds a KML point placemark's name and its single coordinate.
''' </summary>
Public Class KmlMarker
    Public Name As String
    Public Coordinate As Gps.GeoCoordinate
End Class
