''' <summary>
''' One sample of a recording. The raw values are those a file stores; Speed (km/h), Accel and
''' Angle are the values the screens show.
''' </summary>
Public Class DataAcq
    Public Timestamp As UInt32 ' ms
    Public Coordinate As Gps.GeoCoordinate
    Public Speed As Double ' km/h
    Public SpeedRaw As Double
    Public Accel As Double ' g
    Public AccelX As Double
    Public AccelRawX As Double
    Public AccelY As Double
    Public Angle As Double ' °
    Public AngleX As Double

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the single accel value both as the total and as its X component; SpeedRaw, AccelRawX,
    ''' AccelY and both angles stay 0.
    ''' </summary>
    Public Sub New(ByVal timestamp As UInt32, ByVal coordinate As Gps.GeoCoordinate, ByVal speed As Single, ByVal accel As Single)
        Me.Timestamp = timestamp
        Me.Coordinate = coordinate
        Me.Speed = speed
        Me.Accel = accel
        Me.AccelX = accel
    End Sub

    Public Shared Function GetCoordinateList(ByVal dataAcqList As List(Of DataAcq)) As List(Of Gps.GeoCoordinate)
        ' Keeps the order of the samples, one coordinate per sample.
        Return dataAcqList.Select(Function(x) x.Coordinate).ToList()
    End Function

    ''' <summary>
    ''' An empty list gives the coordinate 0, 0.
    ''' </summary>
    Public Shared Function GetAverageCoordinate(ByVal dataAcqList As List(Of DataAcq)) As Gps.GeoCoordinate
        ' Average throws on an empty sequence, hence the early return of 0, 0.
        If dataAcqList.Count = 0 Then Return New Gps.GeoCoordinate(0, 0)
        ' Averages each axis separately, e.g. longitudes 2.0 and 4.0 give 3.0; the longitude mean
        ' is passed as the first argument.
        Return New Gps.GeoCoordinate(dataAcqList.Average(Function(x) x.Coordinate.Longitude), dataAcqList.Average(Function(x) x.Coordinate.Latitude))
    End Function
End Class

''' <summary>
''' Compares every field, so two samples match only when all stored values are identical.
''' </summary>
Public Class DataAcqEqualityComparer
    Implements IEqualityComparer(Of DataAcq)

    Public Overloads Function Equals(ByVal x As DataAcq, ByVal y As DataAcq) As Boolean Implements IEqualityComparer(Of DataAcq).Equals
        Return x.Timestamp = y.Timestamp AndAlso x.Coordinate = y.Coordinate AndAlso
               x.Speed = y.Speed AndAlso x.SpeedRaw = y.SpeedRaw AndAlso x.Accel = y.Accel AndAlso x.AccelX = y.AccelX AndAlso
               x.AccelRawX = y.AccelRawX AndAlso x.AccelY = y.AccelY AndAlso x.Angle = y.Angle AndAlso x.AngleX = y.AngleX
    End Function

    Public Overloads Function GetHashCode(ByVal obj As DataAcq) As Integer Implements IEqualityComparer(Of DataAcq).GetHashCode
        ' Uses only the timestamp and coordinate, a subset of what Equals checks, so equal samples
        ' still hash alike.
        Return obj.Timestamp.GetHashCode() Xor obj.Coordinate.Latitude.GetHashCode() Xor obj.Coordinate.Longitude.GetHashCode()
    End Function
End Class
