''' <summary>
''' A named KML line trace, holding its coordinates in file order.
''' </summary>
Public Class KmlTrace
    Public Name As String
    Public CoordinateList As New List(Of Gps.GeoCoordinate)

    Public Sub Clear()
        Name = String.Empty
        CoordinateList.Clear()
    End Sub

End Class
