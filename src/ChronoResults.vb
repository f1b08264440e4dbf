' Stores timing records for each lap and derives the best lap, the best time for each partial
' across laps, and an ideal time. UInteger.MaxValue serves as the "no time yet" marker in lap,
' partial and best-time values, so every minimum search starts from it and keeps any smaller
' value. GetIdealTime relies on both GetBestLap and GetBestPartial and combines their results.
Option Compare Text

Public Class ChronoResults

    Private _lapResultList As New List(Of ChronoLapResults)


    Public ReadOnly Property LapResults As List(Of ChronoLapResults)
        Get
            Return _lapResultList
        End Get
    End Property

    Public Function GetBestLap() As ChronoBestTime
        Dim _return As New ChronoBestTime

        For lap = 0 To LapResults.Count - 1
            ' The strict comparison keeps the earliest lap on ties. A lap with any unset partial
            ' reports MaxValue, so it is never chosen.
            If _return.Time > LapResults(lap).Time Then
                _return = New ChronoBestTime(LapResults(lap).Time, lap)
            End If
        Next

        Return _return
    End Function

    Public Function GetBestPartial() As ChronoBestTime()
        Dim _return() As ChronoBestTime = {}

        If LapResults.Count > 0 Then
            ' The number of partials comes from the first lap. Laps with a different count are
            ' skipped at the next check.
            _return = New ChronoBestTime(LapResults(0).PartialTime.Count - 1) {}

            'Initializate
            For [partial] = 0 To _return.Count - 1
                _return([partial]) = New ChronoBestTime
            Next

            'Initializate with substitution method
            For lap = 0 To LapResults.Count - 1
                If _return.Count = LapResults(lap).PartialTime.Count Then
                    For [partial] = 0 To _return.Count - 1
                        If _return([partial]).Time > LapResults(lap).PartialTime([partial]) Then
                            _return([partial]) = New ChronoBestTime(LapResults(lap).PartialTime([partial]), lap)
                        End If
                    Next
                End If
            Next

        End If

        Return _return
    End Function

    Public Function GetIdealTime() As UInteger
        Dim bestLapTime As ChronoBestTime = GetBestLap()
        Dim bestPartial() As ChronoBestTime = GetBestPartial()
        Dim sumPartial As UInteger = 0

        For [partial] = 0 To bestPartial.Count - 1
            ' Math.Min caps each addition so the sum saturates instead of overflowing. For
            ' example, with a sum of 10 and a partial of MaxValue, it adds MaxValue-10 and the
            ' result is MaxValue. So a single missing partial makes the ideal time MaxValue.
            sumPartial += Math.Min(UInteger.MaxValue - sumPartial, bestPartial([partial]).Time)
        Next

        ' A zero sum occurs when there are no partials, and then the best lap time is used
        ' instead.
        sumPartial = If(sumPartial = 0, bestLapTime.Time, sumPartial)

        Return sumPartial
    End Function

End Class

Public Class ChronoLapResults
    Public StartTimestamp As UInteger = 0
    Public EndTimestamp As UInteger = UInteger.MaxValue
    Public PartialTime() As UInteger
    Public Intermediates() As Intermediate

    Public Sub New(ByVal PartialCount As Integer, ByVal StartTimestamp As UInteger)
        Me.StartTimestamp = StartTimestamp

        ' With a count of zero or less, both arrays stay Nothing.
        If PartialCount > 0 Then
            Me.PartialTime = New UInteger(PartialCount - 1) {}
            Me.Intermediates = New Intermediate(PartialCount - 1) {}

            For index = 0 To PartialCount - 1
                Me.PartialTime(index) = UInteger.MaxValue
                Me.Intermediates(index) = New Intermediate
            Next
        End If
    End Sub

    Public Class Intermediate
        Public StartTimestamp As UInteger = UInteger.MaxValue
        Public EndTimestamp As UInteger = 0

        Public ReadOnly Property Time As UInteger
            Get
                ' A start after the end yields MaxValue. This includes the default values, where
                ' start is MaxValue and end is 0.
                Return If(StartTimestamp <= EndTimestamp, EndTimestamp - StartTimestamp, UInteger.MaxValue)
            End Get
        End Property
    End Class

    Public ReadOnly Property Time As UInteger
        Get
            ' The lap has no time until every partial is set. After that, its time is end minus
            ' start.
            Return If(Me.PartialTime.Contains(UInteger.MaxValue), UInteger.MaxValue, EndTimestamp - StartTimestamp)
        End Get
    End Property

    Public ReadOnly Property TimeFromBeginning As UInteger
        Get
            Return Me.EndTimestamp 'for now
        End Get
    End Property

End Class

Public Class ChronoBestTime
    ''' <summary>
    ''' These defaults mean no best time has been found. Any real time compares as smaller than this
    ''' value.
    ''' </summary>
    Private _time As UInteger = UInteger.MaxValue
    Private _lapNum As Integer = -1

    Public Sub New()

    End Sub

    Public Sub New(ByVal time As UInteger, ByVal lapNum As Integer)
        Me.Time = time
        Me.LapNum = lapNum
    End Sub

    Public Property Time As UInteger
        Get
            Return _time
        End Get
        Private Set(value As UInteger)
            _time = value
        End Set
    End Property

    Public Property LapNum As Integer
        Get
            Return _lapNum
        End Get
        Private Set(value As Integer)
            _lapNum = value
        End Set
    End Property


End Class
