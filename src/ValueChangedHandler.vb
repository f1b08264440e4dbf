''' <summary>
''' Handler signature that receives the sender and the changed Decimal value.
''' </summary>
Public Delegate Sub ValueChangedHandler(ByVal sender As Object, ByVal value As Decimal)
