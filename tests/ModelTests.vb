Public Class ModelTests
    <Fact>
    Public Sub GpsMarkerNameKeepsTypeAndNumber()
        Dim marker As New GpsMarker(GpsMarkerType.TypeTime, 2, New GeoCoordinate(1, 2))
        Dim back As New GpsMarker(marker.Name, marker.Coordinate)
        Assert.Equal(GpsMarkerType.TypeTime, back.Type)
        Assert.Equal(2, back.Number)
        Assert.Equal(GpsMarkerType.TypeUnknowned, New GpsMarker("Virage", New GeoCoordinate()).Type)
    End Sub
End Class
