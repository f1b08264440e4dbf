''' <summary>
''' Turns a sequence of GPS acquisitions into lap and sector times by detecting when the vehicle
''' passes each start or timing marker. GetResults wraps the markers in stateful MarkerMatch
''' objects. It then feeds every measurement, in order, to every marker, together with a
''' speed-dependent detection radius from GetDetectDistance. A marker reports a crossing once the
''' vehicle has entered its zone and starts moving away, and TimestampCorrection interpolates the
''' moment of passage between the last two fixes. GetResults then files each crossing either as a
''' partial time or as the boundary of a new lap.
''' </summary>
Public Class ChronoGpsCalculation
#Region "Constantes"
    ''' <summary>
    ''' Converts speed into the distance covered between two consecutive fixes.
    ''' </summary>
    Private Const GPS_UPDATE_RATE As Double = 10 '[Hz] fréquence de mise à jour GPS
#End Region

#Region "Méthode(s) public(s)"
    Public Shared Function GetResults(ByVal markerGpsList As List(Of GpsMarker),
                                       ByVal DataAcqList As List(Of DataAcq),
                                       ByVal trackWidth As Double,
                                       ByVal gpsPrecision As Double) As ChronoResults
        Dim CR As New ChronoResults

        Try
            If markerGpsList Is Nothing Then Return CR
            If DataAcqList Is Nothing Then Return CR
            If DataAcqList.Count = 0 Then Return CR

            Dim markerMatchList As List(Of MarkerMatch) = GetMarkerMatch(markerGpsList)
            ' Without exactly one start marker the lap boundaries are undefined, so an empty
            ' result is returned.
            If (markerMatchList.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart)).Count <> 1 Then Return CR

            ' Calcul de timestamp
            Dim previousProcessedTimestamp As UInteger = 0
            ' Last marker crossed within the current lap, or -1 once a new lap has begun.
            Dim previousSavedMarkerNumber As Integer = -1
            ' Marker expected next; starting at -1 means the very first crossing never records a
            ' partial time.
            Dim previousProcessedMarkerNumber As Integer = -1
            ' The first lap is opened with start timestamp 0, before any crossing has been seen.
            Dim currentLapResults As New ChronoLapResults(markerMatchList.Count, 0)
            CR.LapResults.Add(currentLapResults)
            For measurementIndex As Integer = 0 To DataAcqList.Count - 1

                Dim detectDistance As Double = GetDetectDistance(DataAcqList(measurementIndex).Speed, trackWidth, gpsPrecision)

                For Each marker As MarkerMatch In markerMatchList
                    ' Every marker must see every measurement because GetTimestamp keeps
                    ' per-marker state between calls; it returns UInteger.MaxValue when no
                    ' crossing completes.
                    Dim currentTimestamp As UInteger = marker.GetTimestamp(DataAcqList(measurementIndex), detectDistance)

                    ' Crossings not later than the last accepted one are dropped, which also
                    ' rejects two markers reporting the same instant.
                    If currentTimestamp = UInteger.MaxValue OrElse currentTimestamp <= previousProcessedTimestamp Then Continue For

                    ' A partial time is stored only when markers are crossed in the expected
                    ' sequence; a skipped marker leaves its slot unset.
                    If marker.Number = previousProcessedMarkerNumber Then
                        currentLapResults.PartialTime(previousProcessedMarkerNumber) = currentTimestamp - previousProcessedTimestamp
                    End If
                    ' Crossing the start marker, or a marker numbered no higher than the last one
                    ' saved (the sequence wrapped), closes the lap at this timestamp and opens the
                    ' next lap from it.
                    If marker.Type = GpsMarkerType.TypeStart Or marker.Number <= previousSavedMarkerNumber Then
                        currentLapResults.EndTimestamp = currentTimestamp
                        currentLapResults = New ChronoLapResults(markerMatchList.Count, currentTimestamp)
                        CR.LapResults.Add(currentLapResults)
                        previousSavedMarkerNumber = -1
                    Else
                        previousSavedMarkerNumber = marker.Number
                    End If
                    ' Example: with three markers, crossing marker 2 makes marker 0 the next one
                    ' expected.
                    previousProcessedMarkerNumber = (marker.Number + 1) Mod markerMatchList.Count

                    previousProcessedTimestamp = currentTimestamp
                Next
            Next
        Catch e As Exception
            ' Any exception ends processing, and the laps gathered so far are still returned.
            Trace.WriteLine("GetResults Chrono GPS Exception: " & e.Message)
        End Try

        Return CR
    End Function

    ''' <summary>
    ''' Only start and timing markers take part in timing; other marker types are skipped.
    ''' </summary>
    Private Shared Function GetMarkerMatch(ByVal markerGpsList As List(Of GpsMarker)) As List(Of MarkerMatch)
        Dim markerMatchList As New List(Of MarkerMatch)

        For Each marker As GpsMarker In markerGpsList
            Select Case marker.Type
                Case GpsMarkerType.TypeStart, GpsMarkerType.TypeTime
                    markerMatchList.Add(New MarkerMatch(marker))
            End Select
        Next

        Return markerMatchList
    End Function
#End Region

#Region "Méthode(s) private(s)"
    Private Shared Function TimestampCorrection(ByVal markerCoordinate As Gps.GeoCoordinate, ByVal measurementB As DataAcq, ByVal measurementC As DataAcq) As UInteger
        Dim correctedTimestamp As Integer = CInt(measurementB.Timestamp)

        Dim distanceBM As Double = Gps.GetDistance(markerCoordinate, measurementB.Coordinate)
        Dim distanceMC As Double = Gps.GetDistance(markerCoordinate, measurementC.Coordinate)
        Dim distanceBC As Double = Gps.GetDistance(measurementB.Coordinate, measurementC.Coordinate)
        ' When both fixes coincide no interpolation is possible, and the timestamp of B is kept.
        If distanceBC <> 0 Then
            ' B is the current fix and C the previous one; this is the projection of the marker
            ' onto BC as a fraction of BC, and the timestamp moves from B toward C by that
            ' fraction, unclamped. Example: B at 1000, C at 900, BC 10 m, BM 3 m, MC 7 m gives
            ' (9+100-49)/200 = 0.3, so 1000 - 100·0.3 = 970.
            Dim cosBBC As Double = ((distanceBM ^ 2) + (distanceBC ^ 2) - (distanceMC ^ 2)) / (2 * (distanceBC ^ 2))
            correctedTimestamp += CInt(((CInt(measurementC.Timestamp) - CInt(measurementB.Timestamp)) * cosBBC))
        End If

        Return CUInt(correctedTimestamp)
    End Function

    ''' <summary>
    ''' Combines half the distance travelled between fixes with half the track width, adds the GPS
    ''' precision and applies a 1.5 margin. Example: 72 km/h is 20 m/s, or 2 m per fix, so 1 m; with
    ''' an 8 m track, sqrt(1²+4²) ≈ 4.12, plus 2 m precision gives 6.12, times 1.5 ≈ 9.18 m.
    ''' </summary>
    Private Shared Function GetDetectDistance(ByVal speed As Double, ByVal trackWidth As Double, ByVal gpsPrecision As Double) As Double
        Dim detectBorder As Double
        Dim halfTrackWidth As Double
        Dim halfGpsUpdateDistance As Double

        Dim speedInMs As Double = (speed * 1000) / 3600 ' [m/s]
        halfGpsUpdateDistance = (speedInMs / GPS_UPDATE_RATE) / 2 ' [m]
        halfTrackWidth = trackWidth / 2 ' [m]
        detectBorder = Math.Sqrt(halfGpsUpdateDistance ^ 2 + halfTrackWidth ^ 2) ' [m]

        Dim detectDistance As Double = detectBorder + gpsPrecision ' [m]
        Return detectDistance * 1.5
    End Function
#End Region

#Region "Class(s)"
    ''' <summary>
    ''' Holds per-marker detection state across calls, so each instance must receive measurements in
    ''' chronological order.
    ''' </summary>
    Private Class MarkerMatch
        Inherits GpsMarker

        Private _in As Boolean = False
        Private _matchEnable As Boolean = False
        Private _previousDistance As Double = Double.MaxValue
        Private _previousMeasurement As DataAcq

        Public Sub New(ByVal gpsMarker As GpsMarker)
            Me.Type = gpsMarker.Type
            Me.Number = gpsMarker.Number
            Me.Coordinate = gpsMarker.Coordinate
        End Sub

        Public Function GetTimestamp(ByVal measurement As DataAcq, ByVal detectDistance As Double) As UInteger
            Dim currentDistance As Double = Gps.GetDistance(Me.Coordinate, measurement.Coordinate)

            ' While armed, a growing distance means the previous fix was the closest one, so the
            ' crossing is interpolated between the current and previous fixes and the marker
            ' disarms.
            If _matchEnable And _previousDistance < currentDistance Then
                _matchEnable = False
                Return TimestampCorrection(Me.Coordinate, measurement, _previousMeasurement)
            End If

            ' Entering needs less than the radius but leaving needs more than twice it, so a
            ' marker fires at most once per pass and re-arms only after the vehicle has moved well
            ' away.
            If Not _in And currentDistance < detectDistance Then
                '  - Dans la zone
                _in = True
                _matchEnable = True
            ElseIf _in And currentDistance > (2 * detectDistance) Then
                ' - Hors zone
                _in = False
            End If

            _previousDistance = currentDistance
            _previousMeasurement = measurement

            Return UInteger.MaxValue
        End Function
    End Class
#End Region
End Class
