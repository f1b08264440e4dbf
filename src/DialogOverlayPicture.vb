Public Class DialogOverlayPicture

   Public Sub New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()

   End Sub

   Private Sub DialogOverlayPicture_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      ' KeyPreview is set, so Escape reaches the form from any focused control.
      If (e.KeyCode = Keys.Escape) Then
         Me.DialogResult = Windows.Forms.DialogResult.Cancel
         Me.Close()
      End If
   End Sub
End Class
