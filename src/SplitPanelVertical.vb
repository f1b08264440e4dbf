''' <summary>
''' Split container with its panels one above the other. A double-click on the splitter raises
''' MouseDoubleClick, so the owner can fit the splitter to the upper panel's content.
''' </summary>
Public Class SplitPanelVertical
    Inherits SplitContainer

    Public Sub New()
        MyBase.New()
        Me.Orientation = Orientation.Horizontal
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        ' Only the splitter bar counts, not the border.
        If SplitterRectangle.Contains(e.Location) Then MyBase.OnMouseDoubleClick(e)
    End Sub

End Class
