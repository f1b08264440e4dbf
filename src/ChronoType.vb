''' <summary>
''' Lists the timing sources: none, magnetic or GPS, numbered 0 to 2.
''' </summary>
Public Enum ChronoType
    None = 0
    Magnetic = 1
    GPS = 2
End Enum
