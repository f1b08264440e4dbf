''' <summary>
''' A marker of a map. A .map or a KML file keeps only a marker's name and coordinate, so a typed
''' marker's name is made of its type and number ("Start 2", "Time 0") and gives them back.
''' </summary>
Public Class GpsMarker
    Public Type As GpsMarkerType = GpsMarkerType.TypeUnknowned
    Public Number As Integer = 0
    Public Coordinate As Gps.GeoCoordinate
    Private _name As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal coordinate As Gps.GeoCoordinate)
        Me.Name = name
        Me.Coordinate = coordinate
    End Sub

    Public Sub New(ByVal type As GpsMarkerType, ByVal number As Integer, ByVal coordinate As Gps.GeoCoordinate)
        Me.Type = type
        Me.Number = number
        Me.Coordinate = coordinate
    End Sub

    ''' <summary>
    ''' A name that starts with no type name (KML placemarks) is kept as it is, with an unknown type.
    ''' </summary>
    Public Property Name() As String
        Get
            If Type = GpsMarkerType.TypeUnknowned Then Return _name
            Return TypeName(Type) & " " & Number
        End Get
        Set(ByVal value As String)
            _name = If(value, String.Empty)
            Type = GpsMarkerType.TypeUnknowned
            For Each markerType As GpsMarkerType In [Enum].GetValues(GetType(GpsMarkerType))
                If markerType <> GpsMarkerType.TypeUnknowned AndAlso _name.StartsWith(TypeName(markerType) & " ") Then Type = markerType
            Next
            Number = If(Type = GpsMarkerType.TypeUnknowned, 0, Utils.ExtractNumber(_name.Substring(TypeName(Type).Length)))
        End Set
    End Property

    Private Shared Function TypeName(ByVal type As GpsMarkerType) As String
        Return type.ToString().Substring(4)
    End Function
End Class

Public Class GpsMarkerEqualityComparer
    Implements IEqualityComparer(Of GpsMarker)

    Public Overloads Function Equals(ByVal x As GpsMarker, ByVal y As GpsMarker) As Boolean Implements IEqualityComparer(Of GpsMarker).Equals
        Return x.Type = y.Type AndAlso x.Number = y.Number AndAlso x.Name = y.Name AndAlso x.Coordinate = y.Coordinate
    End Function

    Public Overloads Function GetHashCode(ByVal obj As GpsMarker) As Integer Implements IEqualityComparer(Of GpsMarker).GetHashCode
        Return obj.Name.GetHashCode() Xor obj.Coordinate.Latitude.GetHashCode() Xor obj.Coordinate.Longitude.GetHashCode()
    End Function
End Class
