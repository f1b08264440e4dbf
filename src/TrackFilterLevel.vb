''' <summary>
''' Smoothing applied to an imported track; the value is the number of RoundCorner passes.
''' </summary>
Public Enum TrackFilterLevel
    TrackFilterNone = 0
    TrackFilterLow = 1
    TrackFilterMedium = 2
    TrackFilterHigh = 3
End Enum
