' Runs a linear Kalman filter on a four-element state. The constructor fixes the model matrices,
' and Update performs one predict-and-correct cycle per measurement. X and P carry the estimate
' between calls, so call order matters. The fields are public, so callers may replace any matrix
' between calls.
Imports DotNetMatrix

Public Class KalmanFilter
    Public P As Matrix
    Public X As Matrix
    Public F As Matrix
    Public B As Matrix
    Public U As Matrix
    Public H As Matrix
    Public R As Matrix
    Public Q As Matrix

    Sub New()

        ' Adds 0.2 times elements 3 and 4 to elements 1 and 2 each step, so X=(0,0,5,−5) predicts
        ' (1,−1,5,−5).
        F = New Matrix(New Double(,) _
                       {{1, 0, 0.2, 0}, _
                        {0, 1, 0, 0.2}, _
                        {0, 0, 1, 0}, _
                        {0, 0, 0, 1}})

        B = New Matrix(New Double(,) _
                       {{1, 0, 0, 0}, _
                        {0, 1, 0, 0}, _
                        {0, 0, 1, 0}, _
                        {0, 0, 0, 1}})
        U = New Matrix(New Double(,) {{0}, {0}, {0}, {0}})

        Q = New Matrix(New Double(,) _
                       {{0, 0, 0, 0}, _
                        {0, 0, 0, 0}, _
                        {0, 0, 0.1, 0}, _
                        {0, 0, 0, 0.1}})

        ' Only the first two state elements are observed, so the last two entries of Z have no
        ' effect.
        H = New Matrix(New Double(,) _
                       {{1, 0, 0, 0}, _
                        {0, 1, 0, 0}, _
                        {0, 0, 0, 0}, _
                        {0, 0, 0, 0}})
        R = New Matrix(New Double(,) _
                       {{0.1, 0, 0, 0}, _
                        {0, 0.1, 0, 0}, _
                        {0, 0, 0.1, 0}, _
                        {0, 0, 0, 0.1}})

        X = New Matrix(New Double(,) {{0}, {0}, {0}, {0}})

        ' With P and X both zero, the first Update gets a zero gain, because Q times Ht is zero.
        ' It therefore returns zeros whatever Z holds.
        P = New Matrix(New Double(,) _
                       {{0, 0, 0, 0}, _
                        {0, 0, 0, 0}, _
                        {0, 0, 0, 0}, _
                        {0, 0, 0, 0}})

    End Sub
    ''' <summary>
    ''' Z must be 4×1. The returned matrix is the same object held in X.
    ''' </summary>
    Public Function Update(ByVal Z As Matrix) As Matrix

        '// Predict (Time Update)
        '// x = F * x' + B * u

        X = F.Multiply(X).Add(B.Multiply(U))

        '// P = F * P' * Ft + Q
        P = F.Multiply(P).Multiply(F.Transpose()).Add(Q)

        '// Update (Measurement Update)

        '// K = P*Ht * (H*P*Ht + R)^-1
        Dim K As Matrix = P.Multiply(H.Transpose()).Multiply(H.Multiply(P).Multiply(H.Transpose()).Add(R).Inverse())

        '// x = x' + K (z - H*x')
        X = X.Add(K.Multiply(Z.Subtract(H.Multiply(X))))

        '// P = (I - K*H)*P
        P = Matrix.Identity(P.RowCount).Subtract(K.Multiply(H)).Multiply(P)

        Return X

    End Function

End Class
