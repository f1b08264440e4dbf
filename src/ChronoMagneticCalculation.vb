''' <summary>
''' Splits a list of magnetic marker detections into laps and per-sector partial times, treating
''' each detection as the next marker in a fixed cycle of markerMagneticCount markers. The start
''' index sets the initial slot as count - start - 1. Each detection with a strictly larger
''' timestamp stores the time since the previous one in the current slot, except for the first list
''' entry. It closes the lap when the slot is the last one, then advances the slot modulo the count.
''' Example: count 3, start 1 gives slot 1, and the second detection fills slot 2 and opens a new
''' lap. Invalid arguments give an empty result, and an exception returns the laps built so far.
''' </summary>
Public Class ChronoMagneticCalculation
    Public Shared Function GetResults(ByVal markerMagneticCount As Integer, ByVal markerMagneticStartIndex As Integer, ByVal chronoList As List(Of ChronoMeasurement)) As ChronoResults
        Dim CR As New ChronoResults

        Try
            If markerMagneticCount = 0 Then Return CR
            If markerMagneticStartIndex >= markerMagneticCount Then Return CR
            If chronoList Is Nothing Then Return CR
            If chronoList.Count = 0 Then Return CR

            Dim offsetCurrentMarkerMagneticNumber As Integer = markerMagneticCount - markerMagneticStartIndex - 1

            Dim previousSavedTimestamp As UInteger = 0
            Dim currentLapResults As New ChronoLapResults(markerMagneticCount, 0)
            CR.LapResults.Add(currentLapResults)
            For measurementIndex As Integer = 0 To chronoList.Count - 1
                Dim currentTimestamp As UInteger = chronoList(measurementIndex).Timestamp

                If currentTimestamp > previousSavedTimestamp Then
                    If measurementIndex > 0 Then currentLapResults.PartialTime(offsetCurrentMarkerMagneticNumber) = currentTimestamp - previousSavedTimestamp

                    If offsetCurrentMarkerMagneticNumber = markerMagneticCount - 1 Then
                        currentLapResults.EndTimestamp = currentTimestamp
                        currentLapResults = New ChronoLapResults(markerMagneticCount, currentTimestamp)
                        CR.LapResults.Add(currentLapResults)
                    End If

                    offsetCurrentMarkerMagneticNumber = (offsetCurrentMarkerMagneticNumber + 1) Mod markerMagneticCount
                    previousSavedTimestamp = currentTimestamp
                End If
            Next

        Catch e As Exception
            Trace.WriteLine("GetResults Chrono Magnetic Exception: " & e.Message)
        End Try

        Return CR
    End Function
End Class
