Option Compare Text

Public Class ChronoMagneticCalculation

    ''' <summary>
    ''' Each hit is the next marker in order, starting at markerMagneticStartIndex. A lap closes on
    ''' the hit that reaches marker Count-1.
    ''' </summary>
    Public Shared Function GetResults(ByVal markerMagneticCount As Integer, ByVal markerMagneticStartIndex As Integer, ByVal chronoList As List(Of ChronoMeasurement)) As ChronoResults
        Dim _return As New ChronoResults

        Try
            If markerMagneticCount = 0 Then Exit Try
            If markerMagneticStartIndex >= markerMagneticCount Then Exit Try
            If chronoList Is Nothing Then Exit Try
            If chronoList.Count = 0 Then Exit Try

            'Nexted marker
            Dim markerNext As Integer = markerMagneticCount - markerMagneticStartIndex - 1

            Dim timestampAnt As UInteger = UInteger.MinValue 'Timestamp of last and current gps coordinate

            'Null result
            Dim lapResults As New ChronoLapResults(markerMagneticCount, 0)
            _return.LapResults.Add(lapResults)

            For index = 0 To chronoList.Count - 1
                Dim timestamp As UInteger = chronoList(index).Timestamp

                ' Hits at timestamp 0 and hits not later than the previous one are skipped and do
                ' not advance the marker.
                If timestamp > timestampAnt Then

                    'cronometer
                    If index > 0 Then
                        ' The first hit has no earlier hit, so it gets no partial.
                        lapResults.PartialTime(markerNext) = timestamp - timestampAnt
                    End If

                    'increase lap
                    If markerNext = markerMagneticCount - 1 Then
                        lapResults.EndTimestamp = timestamp
                        lapResults = New ChronoLapResults(markerMagneticCount, timestamp)
                        _return.LapResults.Add(lapResults)
                    End If

                    'Increase marker
                    markerNext = (markerNext + 1) Mod markerMagneticCount

                    'Increase timestamp
                    timestampAnt = timestamp
                End If
            Next index

        Catch ex As Exception
            Trace.WriteLine("GetResults Chrono Magnetic Exception: " & ex.Message)
        End Try

        Return _return
    End Function
End Class
