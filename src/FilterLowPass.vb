' Smooths a signal as a running average held in _currentVal: Update blends each new sample in with
' weight 1/coef, Init sets the starting value, and a coef of 0 resets it to zero.
Option Compare Text

Public Class FilterLowPass
    Private _currentVal As Double

    Public Sub New()

        _currentVal = 0

    End Sub

    Public Sub Init(ByVal Value As Double)

        _currentVal = Value

    End Sub

    'pour améliorer : http://www.usetrace.com/blog/Smooth-Jerky-Signals/

    Public Function Update(newValue As Double, coef As Integer) As Double

        If coef = 0 Then
            _currentVal = 0
        Else
            ' Example with coef 4, stored value 8 and new sample 12: (12 + 8*3) / 4 = 9.
            _currentVal = (newValue + _currentVal * (coef - 1)) / coef
        End If

        Return _currentVal

    End Function

    Public Function Update(newValue As Integer, coef As Integer) As Double

        If coef = 0 Then
            _currentVal = 0
        Else
            _currentVal = (newValue + _currentVal * (coef - 1)) / coef
        End If

        Return _currentVal

    End Function

End Class
