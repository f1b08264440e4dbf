''' <summary>
''' Playback states for media: playing, paused or stopped.
''' </summary>
Public Enum MediaState
    Playing
    Paused
    Stopped
End Enum
