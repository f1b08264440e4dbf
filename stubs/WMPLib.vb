' Stand-in for WMPLib, the type library of the Windows Media Player ActiveX control (not to be had here):
' only the play states and interfaces that MediaPlayer uses. AxWMPLib.AxWindowsMediaPlayer implements them.
Namespace WMPLib

    ''' <summary>
    ''' Play states with the player's numeric values.
    ''' </summary>
    Public Enum WMPPlayState
        wmppsUndefined = 0
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
        wmppsMediaEnded = 8
        wmppsReady = 10
    End Enum

    Public Interface IWMPControls
        Property currentPosition As Double
        Sub play()
        Sub pause()
        Sub [stop]()
    End Interface

    Public Interface IWMPControls2
        Inherits IWMPControls
        Sub [step](ByVal lStep As Integer)
    End Interface

    Public Interface IWMPSettings
        Property volume As Integer
        Property autoStart As Boolean
    End Interface

    Public Interface IWMPErrorItem
        ReadOnly Property errorDescription As String
    End Interface

    Public Interface IWMPError
        ReadOnly Property errorCount As Integer
        Default ReadOnly Property Item(ByVal dwIndex As Integer) As IWMPErrorItem
    End Interface

End Namespace
