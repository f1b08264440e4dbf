''' <summary>
''' NumericUpDown that always shows the sign: "+1.5" for a positive value, "-1.5" for a negative
''' one, "0.0" for zero. The "+" is accepted back when the text is typed.
''' </summary>
Public Class NumericUpDownSign
    Inherits NumericUpDown

    Protected Overrides Sub UpdateEditText()
        MyBase.UpdateEditText()
        ' ChangingText keeps the added sign from being taken as a user edit.
        If Value > 0 AndAlso Not Text.StartsWith("+") Then
            ChangingText = True
            Text = "+" & Text
        End If
    End Sub

End Class
