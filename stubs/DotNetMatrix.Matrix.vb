' Stand-in for DotNetMatrix (a matrix library not to be had here): the operations KalmanFilter uses, in plain
' double arithmetic; Inverse by Gauss-Jordan elimination with partial pivoting.
Namespace DotNetMatrix

    Public Class Matrix

        Private ReadOnly _a As Double(,)

        Public Sub New(ByVal a As Double(,))
            _a = CType(a.Clone(), Double(,))
        End Sub

        Public Sub New(ByVal rows As Integer, ByVal columns As Integer)
            ReDim _a(rows - 1, columns - 1)
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return _a.GetLength(0)
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return _a.GetLength(1)
            End Get
        End Property

        Public Shared Function Identity(ByVal size As Integer) As Matrix
            Dim m As New Matrix(size, size)
            For i As Integer = 0 To size - 1
                m._a(i, i) = 1
            Next
            Return m
        End Function

        ''' <summary>
        ''' No check that ColumnCount equals b.RowCount in this stub, unlike the library, which
        ''' throws ArgumentException; extra rows in b are silently ignored, and too few rows raise
        ''' IndexOutOfRangeException.
        ''' </summary>
        Public Function Multiply(ByVal b As Matrix) As Matrix
            Dim m As New Matrix(RowCount, b.ColumnCount)
            For i As Integer = 0 To RowCount - 1
                For j As Integer = 0 To b.ColumnCount - 1
                    Dim sum As Double = 0
                    For k As Integer = 0 To ColumnCount - 1
                        sum += _a(i, k) * b._a(k, j)
                    Next
                    m._a(i, j) = sum
                Next
            Next
            Return m
        End Function

        Public Function Add(ByVal b As Matrix) As Matrix
            Return Combine(b, 1)
        End Function

        Public Function Subtract(ByVal b As Matrix) As Matrix
            Return Combine(b, -1)
        End Function

        ''' <summary>
        ''' Sizes are not checked against b in this stub, unlike the library, which throws
        ''' ArgumentException when the dimensions differ.
        ''' </summary>
        Private Function Combine(ByVal b As Matrix, ByVal sign As Double) As Matrix
            Dim m As New Matrix(RowCount, ColumnCount)
            For i As Integer = 0 To RowCount - 1
                For j As Integer = 0 To ColumnCount - 1
                    m._a(i, j) = _a(i, j) + sign * b._a(i, j)
                Next
            Next
            Return m
        End Function

        Public Function Transpose() As Matrix
            Dim m As New Matrix(ColumnCount, RowCount)
            For i As Integer = 0 To RowCount - 1
                For j As Integer = 0 To ColumnCount - 1
                    m._a(j, i) = _a(i, j)
                Next
            Next
            Return m
        End Function

        ''' <summary>
        ''' Inverse of a square matrix; throws InvalidOperationException when it is singular.
        ''' </summary>
        Public Function Inverse() As Matrix
            Dim n As Integer = RowCount
            Dim a As Double(,) = CType(_a.Clone(), Double(,))
            Dim inv As Matrix = Identity(n)

            For col As Integer = 0 To n - 1
                Dim pivot As Integer = col
                For r As Integer = col + 1 To n - 1
                    If Math.Abs(a(r, col)) > Math.Abs(a(pivot, col)) Then pivot = r
                Next
                If Math.Abs(a(pivot, col)) < 1.0E-300 Then Throw New InvalidOperationException("Matrix is singular.")

                For j As Integer = 0 To n - 1
                    Dim t As Double = a(col, j) : a(col, j) = a(pivot, j) : a(pivot, j) = t
                    t = inv._a(col, j) : inv._a(col, j) = inv._a(pivot, j) : inv._a(pivot, j) = t
                Next

                Dim p As Double = a(col, col)
                For j As Integer = 0 To n - 1
                    a(col, j) /= p
                    inv._a(col, j) /= p
                Next

                For r As Integer = 0 To n - 1
                    If r = col OrElse a(r, col) = 0 Then Continue For
                    Dim f As Double = a(r, col)
                    For j As Integer = 0 To n - 1
                        a(r, j) -= f * a(col, j)
                        inv._a(r, j) -= f * inv._a(col, j)
                    Next
                Next
            Next

            Return inv
        End Function

    End Class

End Namespace
