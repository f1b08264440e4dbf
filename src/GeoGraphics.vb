' Converts between pixel points on a control and geographic coordinates for a given size, bounds
' and orientation, and shifts bounds by a drag. The constructor fixes the pixels per degree on
' each axis. The two mapping methods apply them per orientation and are inverses of each other.
' The two Translate overloads turn a pixel drag into degree offsets and clamp them against outer
' bounds.
Imports System
Imports System.Drawing
Imports Gps

Public Class GeoGraphics
    Private _physicalSize As Size
    Private _geoBounds As GeoBounds
    Private _orientation As Double
    ''' <summary>
    ''' Pixels per degree horizontally and vertically; both stay 0 when the bounds are invalid,
    ''' which makes the mapping methods return their default.
    ''' </summary>
    Private _ratioWidth As Double = 0
    Private _ratioHeight As Double = 0

    Public Sub New(ByVal physicalSize As Size, ByVal geoBounds As GeoBounds, ByVal orientation As Double)
        _physicalSize = physicalSize
        _geoBounds = geoBounds
        _orientation = orientation

        ' ratio compute
        If Not _geoBounds.Valid Then Exit Sub

        ' At 90 and 270 the view is turned a quarter turn, so screen width spans latitude and
        ' height spans longitude. Example at 0: 800 x 600 pixels over longitudes 2 to 4 and
        ' latitudes 48.5 to 50 gives 400 pixels per degree on both axes.
        If _orientation = 90 Or _orientation = 270 Then
            _ratioWidth = _physicalSize.Width / (_geoBounds.North - _geoBounds.South)
            _ratioHeight = _physicalSize.Height / (_geoBounds.East - _geoBounds.West)
        Else
            _ratioWidth = _physicalSize.Width / (_geoBounds.East - _geoBounds.West)
            _ratioHeight = _physicalSize.Height / (_geoBounds.North - _geoBounds.South)
        End If
    End Sub

    ''' <summary>
    ''' Maps a coordinate to a pixel. Only 90, 180 and 270 are rotated cases; any other orientation
    ''' uses the unrotated formula. Example at 0 with the bounds above: longitude 3, latitude 49
    ''' gives ((3 - 2) * 400, (50 - 49) * 400) = (400, 400).
    ''' </summary>
    Public Function GetPointFromCoordinate(ByVal coordinate As GeoCoordinate) As PointF
        ' default value
        Dim point As New PointF(0, 0)

        ' ratio compute
        If _ratioWidth = 0 Or _ratioHeight = 0 Then Return point

        ' geographic coordinate to physical coordinate
        Select Case _orientation
            Case 90
                point.X = _physicalSize.Width - (_geoBounds.North - coordinate.Latitude) * _ratioWidth
                point.Y = (coordinate.Longitude - _geoBounds.West) * _ratioHeight
            Case 180
                point.X = _physicalSize.Width - (coordinate.Longitude - _geoBounds.West) * _ratioWidth
                point.Y = _physicalSize.Height - (_geoBounds.North - coordinate.Latitude) * _ratioHeight
            Case 270
                point.X = (_geoBounds.North - coordinate.Latitude) * _ratioWidth
                point.Y = _physicalSize.Height - (coordinate.Longitude - _geoBounds.West) * _ratioHeight
            Case Else
                ' Pixel Y grows downward, so latitude is measured down from North.
                point.X = (coordinate.Longitude - _geoBounds.West) * _ratioWidth
                point.Y = (_geoBounds.North - coordinate.Latitude) * _ratioHeight
        End Select

        Return point
    End Function

    ''' <summary>
    ''' Inverse of GetPointFromCoordinate for the same orientation. At 0, (400, 400) returns
    ''' longitude 2 + 400 / 400 = 3 and latitude 50 - 400 / 400 = 49. Invalid bounds yield
    ''' coordinate (0, 0).
    ''' </summary>
    Public Function GetCoordinateFromPoint(ByVal point As PointF) As GeoCoordinate
        ' default value
        Dim coordinate As New GeoCoordinate(0, 0)

        ' ratio compute
        If _ratioWidth = 0 Or _ratioHeight = 0 Then Return coordinate

        ' physical coordinate to geographic coordinate
        Select Case _orientation
            Case 90
                coordinate.Latitude = _geoBounds.North - (_physicalSize.Width - point.X) / _ratioWidth
                coordinate.Longitude = _geoBounds.West + point.Y / _ratioHeight
            Case 180
                coordinate.Longitude = _geoBounds.West + (_physicalSize.Width - point.X) / _ratioWidth
                coordinate.Latitude = _geoBounds.North - (_physicalSize.Height - point.Y) / _ratioHeight
            Case 270
                coordinate.Latitude = _geoBounds.North - point.X / _ratioWidth
                coordinate.Longitude = _geoBounds.West + (_physicalSize.Height - point.Y) / _ratioHeight
            Case Else
                coordinate.Longitude = _geoBounds.West + point.X / _ratioWidth
                coordinate.Latitude = _geoBounds.North - point.Y / _ratioHeight
        End Select

        Return coordinate
    End Function

    ''' <summary>
    ''' Turns a pixel drag into degrees as a fraction of the bounds span. Example at 0: deltaX 80 on
    ''' an 800-pixel width is 0.1 of a 2-degree span, so longitude shifts by +0.2. A positive deltaY
    ''' lowers latitude because pixel Y grows downward. A zero-size control returns the bounds
    ''' unchanged.
    ''' </summary>
    Public Function Translate(ByVal deltaX As Integer, ByVal deltaY As Integer, ByVal geoBoundsMax As GeoBounds) As GeoBounds
        If _physicalSize.Width = 0 Or _physicalSize.Height = 0 Then Return _geoBounds

        ' delta value compute
        Dim deltaLongitude As Double = 0
        Dim deltaLatitude As Double = 0

        Dim ratioX As Double = deltaX / _physicalSize.Width
        Dim ratioY As Double = deltaY / _physicalSize.Height

        Select Case _orientation
            Case 90
                deltaLongitude += (_geoBounds.East - _geoBounds.West) * ratioY
                deltaLatitude += (_geoBounds.North - _geoBounds.South) * ratioX
            Case 180
                deltaLongitude -= (_geoBounds.East - _geoBounds.West) * ratioX
                deltaLatitude += (_geoBounds.North - _geoBounds.South) * ratioY
            Case 270
                deltaLongitude -= (_geoBounds.East - _geoBounds.West) * ratioY
                deltaLatitude -= (_geoBounds.North - _geoBounds.South) * ratioX
            Case Else
                deltaLongitude += (_geoBounds.East - _geoBounds.West) * ratioX
                deltaLatitude -= (_geoBounds.North - _geoBounds.South) * ratioY
        End Select

        Return Translate(deltaLongitude, deltaLatitude, geoBoundsMax)
    End Function

    ''' <summary>
    ''' Shifts the whole box by the deltas, keeping its size, but limits each delta so no edge
    ''' passes geoBoundsMax. Example: East 4 with a maximum East of 4.1 caps deltaLongitude at 0.1.
    ''' </summary>
    Public Function Translate(ByVal deltaLongitude As Double, ByVal deltaLatitude As Double, ByVal geoBoundsMax As GeoBounds) As GeoBounds
        ' *_geoBounds* not valid => no translation
        If Not _geoBounds.Valid Then Return _geoBounds

        ' *geoBoundsMax* limitation
        deltaLongitude = Math.Min(deltaLongitude, geoBoundsMax.East - _geoBounds.East)
        ' The lower limit is applied last, so if the box is wider than geoBoundsMax the west edges
        ' are aligned.
        deltaLongitude = Math.Max(deltaLongitude, geoBoundsMax.West - _geoBounds.West)
        deltaLatitude = Math.Min(deltaLatitude, geoBoundsMax.North - _geoBounds.North)
        deltaLatitude = Math.Max(deltaLatitude, geoBoundsMax.South - _geoBounds.South)

        ' geobound translation
        Dim g As GeoBounds
        g.East = _geoBounds.East + deltaLongitude
        g.West = _geoBounds.West + deltaLongitude
        g.North = _geoBounds.North + deltaLatitude
        g.South = _geoBounds.South + deltaLatitude

        Return g
    End Function

End Class
