''' <summary>
''' Asks where to save a recording that is not on disk yet: "save as", "save to favourites", or
''' cancel. Same dialog as for maps, with the second button pointing at the favourites.
''' </summary>
Public Class DialogSelectMotionFileDestination
    Inherits DialogSelectMapFileDestination

    Public Sub New()
        MyBase.New()
        ButtonSaveAsMy.Text = ResourceManager.GetText("file_system", "save_to_favourites")
    End Sub

    Public Shadows Shared Function ShowDialog(ByVal Owner As IWin32Window, ByVal text As String, ByVal caption As String) As DialogSelectMotionFileDestinationResult
        Using Dlg As New DialogSelectMotionFileDestination
            ' Both result enums list SaveAs, SaveAsMy and Ignore in the same order.
            Return CType(Dlg.Ask(Owner, text, caption), DialogSelectMotionFileDestinationResult)
        End Using
    End Function
End Class
