' Provides spherical-earth distance and angle helpers and the value types they work on.
' GeoCoordinate stores a clamped longitude/latitude pair. It can write itself to a file with
' BinaryFormatter and read one back, where reading goes through GeoCoordinateBinder. GeoBounds is
' a latitude/longitude rectangle built from edges or from a list of points; it measures its sides
' with GetDistance and grows by metre offsets in Inflate. Distances come out in metres, using a
' radius of 6371007.2 in GetDistance and LatitudeToDistance and 6378137 elsewhere.
Imports System.Collections.Generic

Imports System.Security.Permissions
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports System.IO
Imports System.Math
Imports System.Reflection
Imports System.Drawing
Imports System.ComponentModel
Imports System.Xml.Serialization.XmlElementAttribute

Public Class Gps
#Region "Constructor"
#End Region

#Region "Methods Shared Calculs"
    Public Shared Function DegreesToRadians(ByVal Val As Double) As Double
        Return Val * PI / 180
    End Function
    Public Shared Function RadiansToDegrees(ByVal Val As Double) As Double
        Return Val * 180 / PI
    End Function
    ''' <summary>
    ''' Haversine great-circle distance in metres. Identical points return Nothing, which becomes 0.
    ''' Example: from (lon 0, lat 0) to (lon 1, lat 0), dLat is 0 and dLng is 0.0174533 rad, so
    ''' haversine is 7.615e-5, the angle is 0.0174533 rad and the result is about 111195 m.
    ''' </summary>
    Public Shared Function GetDistance(ByVal CoordinateA As GeoCoordinate, ByVal CoordinateB As GeoCoordinate) As Double
        If CoordinateA = CoordinateB Then Return Nothing
        Dim dLat As Double = GPS.DegreesToRadians(CoordinateB.Latitude - CoordinateA.Latitude)
        Dim dLng As Double = GPS.DegreesToRadians(CoordinateB.Longitude - CoordinateA.Longitude)
        Dim a As Double = Sin(dLat / 2)
        a *= a
        Dim c As Double = Sin(dLng / 2)
        c *= c
        Dim haversine As Double = a + ((Cos(GPS.DegreesToRadians(CoordinateA.Latitude)) * Cos(GPS.DegreesToRadians(CoordinateB.Latitude))) * c)
        Dim dAngle As Double = 2 * Asin(Sqrt(haversine))
        Return dAngle * 6371007.2
    End Function
    ''' <summary>
    ''' Angle at B in degrees, found by the law of cosines on the three great-circle side lengths.
    ''' The cosine is clamped to [-1, 1] so rounding cannot push Acos out of range. With sides 3, 4
    ''' and 5 the cosine is (9+16-25)/24 = 0, giving 90.
    ''' </summary>
    Public Shared Function GetAngleB(ByVal CoordinateA As GeoCoordinate, ByVal CoordinateB As GeoCoordinate, ByVal CoordinateC As GeoCoordinate) As Double
        Dim a As Double = GetDistance(CoordinateA, CoordinateB)
        Dim b As Double = GetDistance(CoordinateB, CoordinateC)
        Dim c As Double = GetDistance(CoordinateC, CoordinateA)
        Dim cos As Double = Math.Max(Math.Min((Math.Pow(a, 2) + Math.Pow(b, 2) - Math.Pow(c, 2)) / (2 * a * b), 1), -1)
        Dim angle As Double = Math.Acos(cos)
        Return angle * (180 / Math.PI)
    End Function
    ''' <summary>
    ''' Instance method, unlike the shared helpers above. Acos(Cos(d)) gives |d| for a latitude
    ''' difference d in radians, so the result is the meridian arc in metres: latitudes 0 and 1 give
    ''' about 111195 m.
    ''' </summary>
    Public Function LatitudeToDistance(ByVal Latitude1 As Double, ByVal Latitude2 As Double) As Double
        Dim cos As Double = Math.Cos(GPS.DegreesToRadians(Latitude2) - GPS.DegreesToRadians(Latitude1))
        cos = Math.Max(Math.Min(cos, 1), -1)
        Dim val As Double = Math.Acos(cos)
        Return val * 6371007.2
    End Function
    ''' <summary>
    ''' Works in the reverse direction to LatitudeToDistance, with radius 6378137. For a distance up
    ''' to half the circumference, Acos(Cos(Distance/6378137)) returns Distance/6378137, which is
    ''' added to Latitude in radians, so the result always lies north of Latitude. For example,
    ''' 111319.5 m from latitude 10 gives about 11.
    ''' </summary>
    Public Function DistanceToLatitude(ByVal Latitude As Double, ByVal Distance As Double) As Double
        Dim cos As Double = Math.Cos(Distance / 6378137)
        Return RadiansToDegrees(Math.Acos(cos) + GPS.DegreesToRadians(Latitude))
    End Function
    ''' <summary>
    ''' Great-circle distance in metres between two points on the same parallel. X is read as
    ''' longitude and Y as latitude of the first point, and the second point shares that latitude at
    ''' longitude Lng. The expression is the spherical law of cosines with both latitudes equal.
    ''' </summary>
    Public Function GetLongitudeDistance(ByVal Coordinate As System.Drawing.PointF, ByVal Lng As Double) As Double
        Dim lon1 As Double = GPS.DegreesToRadians(Coordinate.X)
        Dim lat2 As Double = GPS.DegreesToRadians(Coordinate.Y)
        Dim lon2 As Double = GPS.DegreesToRadians(Lng)
        Dim val As Double = ((Math.Sin(lat2) * Math.Sin(lat2)) + ((Math.Cos(lat2) * Math.Cos(lat2)) * Math.Cos(lon2 - lon1)))
        'Math.Acos requires that -1<=d<=1 
        ' but in some rare cases when the points are very close together, d is not within this range. 
        'If not corrected, the result would be indeterminate. 
        val = Math.Max(Math.Min(val, 1), -1)
        'With the angle expressed as a value between 0 à and Pi, we use Math.Acos(x)
        Return Math.Acos(val) * 6378137
    End Function
#End Region

#Region "Structures"
    ''' <summary>
    ''' Objet de Point repéré par Longitude et Latitude.
    ''' </summary>
    <Serializable()>
    <XmlRoot("Class_GeoCoordinate")>
    Public Structure GeoCoordinate
        Implements ISerializable
        Public Shared ReadOnly Empty As GeoCoordinate   'Empty GeoCoordinate
        Private _longitude As Double
        Private _latitude As Double
        ''' <summary>
        ''' Assigns through the properties so their clamping applies: New(200, -95) stores longitude
        ''' 180 and latitude -90.
        ''' </summary>
        Public Sub New(ByVal longitude As Double, ByVal latitude As Double)
            Me.Longitude = longitude
            Me.Latitude = latitude
        End Sub

        <DefaultValue(GetType(Integer), "0")>
        <Category("Appearance")>
            <Description("Index de l'image du noeux racine.")>
        Public Property Longitude() As Double
            Get
                Return Me._longitude
            End Get
            Set(ByVal value As Double)
                Me._longitude = Math.Min(Math.Max(value, -180), 180)
            End Set
        End Property
        <Category("Appearance")>
            <Description("Index de l'image du noeux racine.")>
            <DefaultValue(GetType(Integer), "0")>
        Public Property Latitude() As Double
            Get
                Return Me._latitude
            End Get
            Set(ByVal value As Double)
                Me._latitude = Math.Min(Math.Max(value, -90), 90)
            End Set
        End Property

        ''' <summary>
        ''' Exact floating-point comparison of both components; GeoCoordinateEqualityComparer.Equals
        ''' gives the same result.
        ''' </summary>
        Public Shared Operator =(x As GeoCoordinate, y As GeoCoordinate) As Boolean
            If x.Longitude <> y.Longitude Then Return False
            If x.Latitude <> y.Latitude Then Return False
            Return True
        End Operator
        Public Shared Operator <>(x As GeoCoordinate, y As GeoCoordinate) As Boolean
            Return Not (x = y)
        End Operator

        ''' <summary>
        ''' Deserialization constructor that writes the fields directly, so stored values skip the
        ''' clamping in the property setters; its key names must match those written by
        ''' GetObjectData.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me._longitude = info.GetDouble("Longitude")
            Me._latitude = info.GetDouble("Latitude")

        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("Longitude", Me.Longitude)
            info.AddValue("Latitude", Me.Latitude)
        End Sub
        Public Sub serialize(ByVal fileName As String)

            ' FileMode.Create replaces any existing file at fileName.
            Using writer As New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)

                Dim f As New BinaryFormatter
                f.Serialize(writer, Me)
            End Using
        End Sub
        ''' <summary>
        ''' Instance method that ignores the current value and returns the coordinate read from
        ''' fileName. The binder is set before Deserialize, so any type in the stream other than
        ''' GeoCoordinate raises SerializationException.
        ''' </summary>
        Public Function deSerialize(ByVal fileName As String) As GeoCoordinate
            Dim f As New BinaryFormatter
            f.Binder = New GeoCoordinateBinder
            Dim t As New GeoCoordinate
            Using reader As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                t = DirectCast(f.Deserialize(reader), GeoCoordinate)
            End Using

            Return t
        End Function
    End Structure
    ''' <summary>
    ''' Restricts binary deserialization to the GeoCoordinate type.
    ''' </summary>
    Private NotInheritable Class GeoCoordinateBinder
        Inherits SerializationBinder
        ''' <summary>
        ''' Called by the formatter for each type name in the stream; only the exact full name of
        ''' GeoCoordinate maps to a type, and anything else throws and stops the read.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(GeoCoordinate).FullName Then Return GetType(GeoCoordinate)
            Throw New SerializationException("Unexpected type: " & typeName)
        End Function
    End Class
    ''' <summary>
    ''' Cet objet repère un rectangle géographique.
    ''' </summary>
    <Serializable()>
    Public Structure GeoBounds
        Implements ISerializable
        Public Shared ReadOnly Empty As GeoBounds
        Public North As Double
        Public South As Double
        Public West As Double
        Public East As Double
        ''' <summary>
        ''' A null or empty list leaves all four edges at zero. Otherwise the edges come from the
        ''' extreme points: (lon 2, lat 48) and (lon 5, lat 43) give North 48, South 43, West 2 and
        ''' East 5.
        ''' </summary>
        Public Sub New(ByVal CoordinateList As List(Of GeoCoordinate))
            If Not CoordinateList Is Nothing Then
                If CoordinateList.Count = 0 Then Exit Sub
                Me.North = CoordinateList.Max(Function(P) P.Latitude)
                Me.South = CoordinateList.Min(Function(P) P.Latitude)
                Me.West = CoordinateList.Min(Function(P) P.Longitude)
                Me.East = CoordinateList.Max(Function(P) P.Longitude)
            End If
        End Sub
        Public Sub New(ByVal north As Double, ByVal south As Double, ByVal west As Double, ByVal east As Double)
            Me.North = north
            Me.South = south
            Me.West = west
            Me.East = east
        End Sub
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.North = info.GetDouble("North")
            Me.South = info.GetDouble("South")
            Me.East = info.GetDouble("East")
            Me.West = info.GetDouble("West")

        End Sub
        ''' <summary>
        ''' Edges are inclusive, so a point lying exactly on West, East, South or North counts as
        ''' inside.
        ''' </summary>
        Public Function Contains(ByVal x As GeoCoordinate) As Boolean
            If (x.Longitude < Me.West) Then Return False
            If (x.Longitude > Me.East) Then Return False
            If (x.Latitude < Me.South) Then Return False
            If (x.Latitude > Me.North) Then Return False
            Return True
        End Function

        Public Shared Operator =(x As GeoBounds, y As GeoBounds) As Boolean
            If x.North <> y.North Then Return False
            If x.South <> y.South Then Return False
            If x.East <> y.East Then Return False
            If x.West <> y.West Then Return False
            Return True
        End Operator
        Public Shared Operator <>(x As GeoBounds, y As GeoBounds) As Boolean
            Return Not (x = y)
        End Operator

        ''' <summary>
        ''' Length of the north edge in metres, from the north-east to the north-west corner;
        ''' GeoCoordinate takes longitude first.
        ''' </summary>
        Public ReadOnly Property WestEastDistance() As Double
            Get
                Dim p1 As GeoCoordinate = New GeoCoordinate(Me.East, Me.North)
                Dim p2 As GeoCoordinate = New GeoCoordinate(Me.West, Me.North)
                Return GetDistance(p1, p2)
            End Get
        End Property
        ''' <summary>
        ''' Length of the east edge in metres, from the north-east to the south-east corner.
        ''' </summary>
        Public ReadOnly Property NorthSouthDistance() As Double
            Get
                Dim p1 As GeoCoordinate = New GeoCoordinate(Me.East, Me.North)
                Dim p2 As GeoCoordinate = New GeoCoordinate(Me.East, Me.South)
                Return GetDistance(p1, p2)
            End Get
        End Property
        ''' <summary>
        ''' Length of the diagonal in metres, from the north-east to the south-west corner.
        ''' </summary>
        Public ReadOnly Property Distance() As Double
            Get
                Dim p1 As GeoCoordinate = New GeoCoordinate(Me.East, Me.North)
                Dim p2 As GeoCoordinate = New GeoCoordinate(Me.West, Me.South)
                Return GetDistance(p1, p2)
            End Get
        End Property

        ''' <summary>
        ''' Requires strictly positive width and height, so a default bounds or one built from a
        ''' single point is not valid.
        ''' </summary>
        Public ReadOnly Property Valid() As Boolean
            Get
                If Not Me.East > Me.West Then Return False
                If Not Me.North > Me.South Then Return False
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Grows each edge by a distance in metres and returns a new bounds, leaving this one
        ''' unchanged. The parameter order here is north, south, east, west, unlike the
        ''' constructor's north, south, west, east.
        ''' </summary>
        Public Function Inflate(ByVal north As Double, ByVal south As Double, ByVal east As Double, ByVal west As Double) As GeoBounds
            Dim bounds As New GeoBounds
            Dim parallelRadius As Double

            'calculate the new north/south bounds, limiting to the valid geo coords
            Dim earthRadius As Double = 6378137 ' meters
            ' Metres become degrees through Sin(m/R) taken as radians: 1000 m adds about 0.00898
            ' degrees to North, capped at 90.
            bounds.North = Math.Min(Me.North + (RadiansToDegrees(Math.Sin(north / earthRadius))), 90)
            bounds.South = Math.Max(Me.South - (RadiansToDegrees(Math.Sin(south / earthRadius))), -90)

            'calculate the new east/west bounds, limiting to the valid geo coords
            parallelRadius = Math.Min(Math.Cos(DegreesToRadians(bounds.North)), Math.Cos(DegreesToRadians(bounds.South))) * earthRadius
            ' East and west offsets use the radius of the parallel at whichever new edge lies
            ' farther from the equator, which gives the larger degree step of the two. At 60
            ' degrees that radius is half, so 1000 m becomes about 0.018 degrees; results are
            ' capped at 180 and -180.
            bounds.East = Math.Min(Me.East + (RadiansToDegrees(Math.Sin(east / parallelRadius))), 180)
            bounds.West = Math.Max(Me.West - (RadiansToDegrees(Math.Sin(west / parallelRadius))), -180)

            Return bounds
        End Function
        ''' <summary>
        ''' Applies northSouth to both the north and south edges and eastWest to both the east and
        ''' west edges.
        ''' </summary>
        Public Function Inflate(ByVal northSouth As Double, ByVal eastWest As Double) As GeoBounds
            Return Me.Inflate(northSouth, northSouth, eastWest, eastWest)
        End Function
        ''' <summary>
        ''' Uses the same distance on all four sides.
        ''' </summary>
        Public Function Inflate(ByVal value As Double) As GeoBounds
            Return Me.Inflate(value, value)
        End Function


        ''' <summary>
        ''' Writes the four edges under the names that the deserialization constructor reads back;
        ''' the attribute demands serialization-formatter permission from callers.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("North", Me.North)
            info.AddValue("South", Me.South)
            info.AddValue("East", Me.East)
            info.AddValue("West", Me.West)
        End Sub
    End Structure
    ''' <summary>
    ''' Plain pair of horizontal and vertical components; nothing here fixes their units.
    ''' </summary>
    Public Structure GeoDistance
        Public Horizontal As Double
        Public Vertical As Double

        Public Sub New(ByVal Horizontal As Double, ByVal Vertical As Double)
            Me.Horizontal = Horizontal
            Me.Vertical = Vertical
        End Sub
    End Structure
    Public Class GeoCoordinateEqualityComparer
        Implements IEqualityComparer(Of GeoCoordinate)

        Public Overloads Function Equals(ByVal x As GeoCoordinate, ByVal y As GeoCoordinate) As Boolean Implements IEqualityComparer(Of GeoCoordinate).Equals
            If x.Latitude <> y.Latitude Then Return False
            If x.Longitude <> y.Longitude Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Combines the structure's default hash code with the latitude and longitude hashes by
        ''' XOR.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As GeoCoordinate) As Integer Implements IEqualityComparer(Of GeoCoordinate).GetHashCode
            Dim hash As Integer = obj.GetHashCode()
            hash = hash Xor obj.Latitude.GetHashCode()
            hash = hash Xor obj.Longitude.GetHashCode()
            Return hash
        End Function
    End Class
#End Region

End Class
