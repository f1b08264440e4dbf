Option Compare Text

''' <summary>
''' Builds lap results from GPS samples by detecting when each sample passes close to a start or
''' time marker.
''' </summary>
Public Class ChronoGpsCalculation

    ''' <summary>
    ''' Samples per second. GetDetectDistance divides speed by this to get the distance travelled
    ''' between two samples.
    ''' </summary>
    Private Const GPS_UPDATE_RATE As Double = 10

    ''' <summary>
    ''' Returns only the initial lap when either list is null, there are no samples, or there is not
    ''' exactly one start marker. An exception ends processing, and laps built so far are returned.
    ''' </summary>
    Public Shared Function GetResults(ByVal markerGpsList As List(Of GpsMarker), ByVal motionList As List(Of MotionMeasurement), ByVal trackWidth As Double, ByVal gpsPrecision As Double) As ChronoResults

        Dim _return As New ChronoResults

        Try

            If markerGpsList Is Nothing Then Exit Try
            If motionList Is Nothing Then Exit Try
            If motionList.Count = 0 Then Exit Try

            Dim markerMatchList As List(Of MarkerMatch) = GetMarkerMatch(markerGpsList)

            ' A single start marker is needed because crossing it is what closes a lap.
            If markerMatchList.FindAll(Function(x) x.Type = GpsMarkerType.TypeStart).Count <> 1 Then Exit Try

            ' Starts at 0, and a crossing is used only if it is strictly later than the previous
            ' one, so repeated or out-of-order crossings are dropped.
            Dim timestampAnt As New UInteger
            ' -1 means no time marker has been passed since the lap started.
            Dim markerAnt As Integer = -1
            ' -1 means no crossing has been seen yet, so the first crossing never stores a
            ' partial.
            Dim markerMatchNextIndex As Integer = -1 'next match index

            ' Lap 0 runs from timestamp 0 to the first lap-closing crossing.
            Dim lapResults As New ChronoLapResults(markerMatchList.Count, 0)
            _return.LapResults.Add(lapResults)

            For index = 0 To motionList.Count - 1
                'Determine detect distance
                Dim detectDistance As Double = GetDetectDistance(motionList(index).Speed, trackWidth, gpsPrecision)

                'For each gps point, compare with unmatched markers
                For Each match In markerMatchList
                    ' Call this for every marker on every sample, even when the result is ignored,
                    ' so each marker keeps its previous distance up to date.
                    Dim timestamp As UInteger = match.GetTimestamp(motionList(index), detectDistance)

                    If timestamp <> UInteger.MaxValue Then
                        If timestamp > timestampAnt Then

                            ' A partial is stored only for the marker expected next. A skipped
                            ' marker leaves its partial at UInteger.MaxValue, which makes that
                            ' lap's Time MaxValue.
                            If match.Number = markerMatchNextIndex Then
                                'Save partial time
                                lapResults.PartialTime(markerMatchNextIndex) = timestamp - timestampAnt
                            End If

                            ' A lap also closes when the marker number does not increase, meaning
                            ' the sequence has wrapped around.
                            If match.Type = GpsMarkerType.TypeStart Or match.Number <= markerAnt Then 'Start and end of lap

                                'Save end time
                                lapResults.EndTimestamp = timestamp

                                'Create next lap results
                                lapResults = New ChronoLapResults(markerMatchList.Count, timestamp)
                                _return.LapResults.Add(lapResults)

                                'next first marker beacause is start
                                markerAnt = -1
                            Else 'Normal partial
                                markerAnt = match.Number
                            End If

                            'Save next partial index
                            markerMatchNextIndex = (match.Number + 1) Mod markerMatchList.Count

                            timestampAnt = timestamp
                        End If
                    End If
                Next
            Next


        Catch ex As Exception
            Trace.WriteLine("GetResults Chrono GPS Exception: " & ex.Message)
        End Try

        Return _return
    End Function

    ''' <summary>
    ''' Only start and time markers take part in timing. Other marker types are dropped.
    ''' </summary>
    Private Shared Function GetMarkerMatch(ByVal markerGpsList As List(Of GpsMarker)) As List(Of MarkerMatch)
        Dim _return As New List(Of MarkerMatch)

        For Each marker In markerGpsList
            If marker.Type = GpsMarkerType.TypeStart Or marker.Type = GpsMarkerType.TypeTime Then
                _return.Add(New MarkerMatch(marker))
            End If
        Next

        Return _return
    End Function

    ''' <summary>
    ''' Projects the marker onto the segment between B (current sample) and C (previous sample).
    ''' distX is the fraction of the way from B to C, from the law of cosines. Example: tB=1000,
    ''' tC=900, marker at the midpoint gives distX=0.5 and a result of 950. When B and C share a
    ''' coordinate, tB is returned. distX can fall outside 0..1, in which case the result lies
    ''' outside the two timestamps.
    ''' </summary>
    Private Shared Function TimestampCorrection(ByVal markerCoordinate As Gps.GeoCoordinate, ByVal measurementB As MotionMeasurement, ByVal measurementC As MotionMeasurement) As UInteger
        Dim timestampMarker As Integer = CInt(measurementB.Timestamp)
        Dim distA As Double = Gps.GetDistance(markerCoordinate, measurementB.Coordinate)  'distance B angle marker
        Dim distB As Double = Gps.GetDistance(markerCoordinate, measurementC.Coordinate)  'distance opposite angle marker
        Dim distC As Double = Gps.GetDistance(measurementB.Coordinate, measurementC.Coordinate)  'distance opposite measurement
        If distC <> 0 Then
            Dim distX As Double = (distA ^ 2 + distC ^ 2 - distB ^ 2) / (2 * distC ^ 2)
            timestampMarker += CInt((CInt(measurementC.Timestamp) - CInt(measurementB.Timestamp)) * distX)
        End If

        Return CUInt(timestampMarker)
    End Function

    ''' <summary>
    ''' Speed in km/h becomes m/s. Half a sample step is combined with half the track width.
    ''' Example: 36 km/h at 10 Hz is 0.5, width 10 is 5, hypotenuse about 5.02, plus precision 3
    ''' gives 8.02, times 1.5 gives 12.04.
    ''' </summary>
    Private Shared Function GetDetectDistance(ByVal speed As Double, ByVal trackWidth As Double, ByVal gpsPrecision As Double) As Double
        'Get distance speed
        Dim speedMeterSecond As Double = speed * 1000 / 3600
        Dim distanceSpeed As Double = speedMeterSecond / GPS_UPDATE_RATE / 2

        'Get distance from center
        Dim distanceCenter As Double = trackWidth / 2

        'Get distance from hypotenuse
        Dim distanceHypo As Double = Math.Sqrt(distanceSpeed ^ 2 + distanceCenter ^ 2)

        'Add gps precision
        Dim detectDistance As Double = distanceHypo + gpsPrecision

        'Add 50%
        Return detectDistance * 1.5
    End Function

    ''' <summary>
    ''' Per-marker state machine. Entering the radius arms it, and the first sample that is farther
    ''' away than the one before it fires.
    ''' </summary>
    Private Class MarkerMatch
        Inherits GpsMarker

        Private _in As Boolean = False
        Private _matchEnable As Boolean = False
        ''' <summary>
        ''' MaxValue means the first sample can never count as moving away.
        ''' </summary>
        Private _previousDistance As Double = Double.MaxValue
        ''' <summary>
        ''' Always set by the time _matchEnable can be True.
        ''' </summary>
        Private _previousMeasurement As MotionMeasurement

        Public Sub New(ByVal marker As GpsMarker)
            Me.Type = marker.Type
            Me.Number = marker.Number
            Me.Coordinate = marker.Coordinate
        End Sub

        Public Function GetTimestamp(ByVal measurement As MotionMeasurement, ByVal detectDistance As Double) As UInteger
            'Get distance
            Dim distance As Double = Gps.GetDistance(Me.Coordinate, measurement.Coordinate)

            'The marker crossing is between the previous measurement and the current 
            If _matchEnable And _previousDistance < distance Then
                ' Disarms so that each entry into the radius yields only one crossing.
                _matchEnable = False

                Return ChronoGpsCalculation.TimestampCorrection(Me.Coordinate, measurement, _previousMeasurement)
            End If

            'Check marker in
            If Not _in And distance < detectDistance Then
                _in = True
                _matchEnable = True

            ElseIf _in And distance > (detectDistance * 2) Then 'Check marker out
                ' Rearming requires moving out to twice the radius, so GPS jitter near the edge
                ' does not trigger repeat crossings.
                _in = False
            End If

            'save distance
            _previousDistance = distance

            'save measurement
            _previousMeasurement = measurement

            'Not time correction
            Return UInteger.MaxValue
        End Function
    End Class
End Class
