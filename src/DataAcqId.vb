''' <summary>
''' Byte-sized identifiers for the kinds of acquired data, numbered 1 through 5.
''' </summary>
Public Enum DataAcqId As Byte
    Timestamp = 1
    GeoCoordinate = 2
	Speed = 3
	Accel = 4
	Angle = 5
End Enum
