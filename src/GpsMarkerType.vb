''' <summary>
''' Serializable GPS marker kinds: unknown, start, stop, time, speed, and the start and stop of
''' minimum and maximum speed.
''' </summary>
<System.Serializable()> _
Public Enum GpsMarkerType
    TypeUnknowned = 0
    TypeStart = 1
    TypeStop = 2
    TypeTime = 3
    TypeSpeed = 4
    TypeSpeedMinStart = 5
    TypeSpeedMinStop = 6
    TypeSpeedMaxStart = 7
    TypeSpeedMaxStop = 8
End Enum
