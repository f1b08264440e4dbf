''' <summary>
''' One magnetic strip crossing of a recording.
''' </summary>
Public Class ChronoMeasurement
    ''' <summary>
    ''' Milliseconds; the only field the comparer below looks at.
    ''' </summary>
    Public Timestamp As UInt32 ' ms
End Class

''' <summary>
''' Crossings are equal when their timestamps match, so a Distinct or HashSet using this comparer
''' keeps one crossing per timestamp.
''' </summary>
Public Class ChronoMeasurementEqualityComparer
    Implements IEqualityComparer(Of ChronoMeasurement)

    Public Overloads Function Equals(ByVal x As ChronoMeasurement, ByVal y As ChronoMeasurement) As Boolean Implements IEqualityComparer(Of ChronoMeasurement).Equals
        Return x.Timestamp = y.Timestamp
    End Function

    Public Overloads Function GetHashCode(ByVal obj As ChronoMeasurement) As Integer Implements IEqualityComparer(Of ChronoMeasurement).GetHashCode
        ' Hashes only the field Equals compares, so equal crossings always share a hash.
        Return obj.Timestamp.GetHashCode()
    End Function
End Class
